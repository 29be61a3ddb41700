/*
 * Holds part of a dockable paint window: designer controls wrapped in properties, a
 * single-instance accessor, and helpers that prepare the edited picture and the main window around
 * it. Each property setter that has a handler detaches that handler from the old control and
 * attaches it to the new one, so replacing a control moves the subscription instead of doubling
 * it. getInstance builds the window once per live instance and loads its settings right after
 * construction. GetDockPaneSizes and RestoreDockPaneSizes share four saved portions and must run
 * in that order. LockBackgrndLayer and UnlockBackgrndLayer flip the same two pieces of main-window
 * state in opposite directions.
 */
using System;
using WeifenLuo.WinFormsUI.Docking;
using Microsoft.VisualBasic.CompilerServices;
using System.Windows.Forms;
using System.Drawing;
using System.ComponentModel;
using System.Drawing.Imaging;

namespace ValvoTra
{
	public partial class frmLanneTecPaint : DockContent
	{
		/// <summary>
		/// Shares rdbBorderStyle_Click with rdbBorder below, so one handler receives the clicks
		/// from both border radio buttons.
		/// </summary>
		internal virtual System.Windows.Forms.RadioButton rdbBorderFilling {
			get { return _rdbBorderFilling; }
			// The Synchronized attribute locks on this form instance for the whole setter, so two
			// setters on the same form cannot interleave their detach and attach steps.
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)] set {
				// A fresh delegate is built on each call. The -= below still removes the earlier
				// subscription, because delegates compare equal by target and method, not by
				// object identity.
				System.EventHandler EventHandler = new System.EventHandler(this.rdbBorderStyle_Click);
				// This null check covers the first assignment, when no control is held yet.
				// Passing null clears the property and leaves the old control with no handler from
				// this form.
				if (this._rdbBorderFilling != null) {
					this._rdbBorderFilling.Click -= EventHandler;
				}
				this._rdbBorderFilling = value;
				if (this._rdbBorderFilling != null) {
					this._rdbBorderFilling.Click += EventHandler;
				}
			}
		}
		/// <summary>
		/// Same detach-then-attach pattern as rdbBorderFilling, wired to the same handler, so a
		/// click on either border option ends in rdbBorderStyle_Click.
		/// </summary>
		internal virtual System.Windows.Forms.RadioButton rdbBorder {
			get { return _rdbBorder; }
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)] set {
				System.EventHandler EventHandler = new System.EventHandler(this.rdbBorderStyle_Click);
				if (this._rdbBorder != null) {
					this._rdbBorder.Click -= EventHandler;
				}
				this._rdbBorder = value;
				if (this._rdbBorder != null) {
					this._rdbBorder.Click += EventHandler;
				}
			}
		}
		/// <summary>
		/// Plain container with no event. The setter only swaps the stored reference, so replacing
		/// the group box wires nothing.
		/// </summary>
		internal virtual System.Windows.Forms.GroupBox grpPenSize {
			get { return _grpPenSize; }
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)] set {
				this._grpPenSize = value;
			}
		}
		/// <summary>
		/// ValueChanged fires for typed entry and arrow clicks, and also when code assigns Value,
		/// so nudLineWidth_ValueChanged runs on programmatic changes too.
		/// </summary>
		internal virtual System.Windows.Forms.NumericUpDown nudLineWidth {
			get { return _nudLineWidth; }
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)] set {
				System.EventHandler EventHandler = new System.EventHandler(this.nudLineWidth_ValueChanged);
				if (this._nudLineWidth != null) {
					this._nudLineWidth.ValueChanged -= EventHandler;
				}
				this._nudLineWidth = value;
				if (this._nudLineWidth != null) {
					this._nudLineWidth.ValueChanged += EventHandler;
				}
			}
		}
		/// <summary>
		/// None of the separators, ToolStripSeparator1 through ToolStripSeparator8, has a handler;
		/// each setter just stores the reference.
		/// </summary>
		internal virtual System.Windows.Forms.ToolStripSeparator ToolStripSeparator4 {
			get { return _ToolStripSeparator4; }
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)] set {
				this._ToolStripSeparator4 = value;
			}
		}
		/// <summary>
		/// Undo and redo are separate buttons with separate handlers: tlbUndo_Click here and
		/// tlbRedo_Click further down.
		/// </summary>
		internal virtual System.Windows.Forms.ToolStripButton tlbUndo {
			get { return _tlbUndo; }
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)] set {
				System.EventHandler EventHandler = new System.EventHandler(this.tlbUndo_Click);
				if (this._tlbUndo != null) {
					this._tlbUndo.Click -= EventHandler;
				}
				this._tlbUndo = value;
				if (this._tlbUndo != null) {
					this._tlbUndo.Click += EventHandler;
				}
			}
		}
		/// <summary>
		/// Neither the gradient group nor its five radio buttons, rdbGradientNone included, gets a
		/// handler in its setter. Choosing a gradient option therefore raises nothing through these
		/// properties.
		/// </summary>
		internal virtual System.Windows.Forms.GroupBox grpColorGradient {
			get { return _grpColorGradient; }
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)] set {
				this._grpColorGradient = value;
			}
		}
		internal virtual System.Windows.Forms.RadioButton rdbGradientDiagonal2 {
			get { return _rdbGradientDiagonal2; }
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)] set {
				this._rdbGradientDiagonal2 = value;
			}
		}
		internal virtual System.Windows.Forms.RadioButton rdbGradientDiagonal1 {
			get { return _rdbGradientDiagonal1; }
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)] set {
				this._rdbGradientDiagonal1 = value;
			}
		}
		internal virtual System.Windows.Forms.RadioButton rdbGradientVertical {
			get { return _rdbGradientVertical; }
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)] set {
				this._rdbGradientVertical = value;
			}
		}
		internal virtual System.Windows.Forms.RadioButton rdbGradientHorizontal {
			get { return _rdbGradientHorizontal; }
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)] set {
				this._rdbGradientHorizontal = value;
			}
		}
		internal virtual System.Windows.Forms.ToolStripButton tlbRedo {
			get { return _tlbRedo; }
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)] set {
				System.EventHandler EventHandler = new System.EventHandler(this.tlbRedo_Click);
				if (this._tlbRedo != null) {
					this._tlbRedo.Click -= EventHandler;
				}
				this._tlbRedo = value;
				if (this._tlbRedo != null) {
					this._tlbRedo.Click += EventHandler;
				}
			}
		}
		/// <summary>
		/// Discard binds its own Click handler, kept apart from the undo and redo buttons.
		/// </summary>
		internal virtual System.Windows.Forms.ToolStripButton tlbDiscard {
			get { return _tlbDiscard; }
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)] set {
				System.EventHandler EventHandler = new System.EventHandler(this.tlbDiscard_Click);
				if (this._tlbDiscard != null) {
					this._tlbDiscard.Click -= EventHandler;
				}
				this._tlbDiscard = value;
				if (this._tlbDiscard != null) {
					this._tlbDiscard.Click += EventHandler;
				}
			}
		}
		/// <summary>
		/// Every tool button in this class binds a distinct *_Click method, from the pen and shapes
		/// to the bucket, pipette, selections, text, zoom, import and replace-color buttons. There
		/// is no shared dispatcher, so each tool has its own entry point.
		/// </summary>
		internal virtual System.Windows.Forms.ToolStripButton tlbRubber {
			get { return _tlbRubber; }
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)] set {
				System.EventHandler EventHandler = new System.EventHandler(this.tlbRubber_Click);
				if (this._tlbRubber != null) {
					this._tlbRubber.Click -= EventHandler;
				}
				this._tlbRubber = value;
				if (this._tlbRubber != null) {
					this._tlbRubber.Click += EventHandler;
				}
			}
		}
		internal virtual System.Windows.Forms.ToolStripSeparator ToolStripSeparator3 {
			get { return _ToolStripSeparator3; }
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)] set {
				this._ToolStripSeparator3 = value;
			}
		}
		internal virtual System.Windows.Forms.ToolStripButton tlbPipette {
			get { return _tlbPipette; }
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)] set {
				System.EventHandler EventHandler = new System.EventHandler(this.tlbPipette_Click);
				if (this._tlbPipette != null) {
					this._tlbPipette.Click -= EventHandler;
				}
				this._tlbPipette = value;
				if (this._tlbPipette != null) {
					this._tlbPipette.Click += EventHandler;
				}
			}
		}
		internal virtual System.Windows.Forms.ToolStripButton tlbBucket {
			get { return _tlbBucket; }
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)] set {
				System.EventHandler EventHandler = new System.EventHandler(this.tlbBucket_Click);
				if (this._tlbBucket != null) {
					this._tlbBucket.Click -= EventHandler;
				}
				this._tlbBucket = value;
				if (this._tlbBucket != null) {
					this._tlbBucket.Click += EventHandler;
				}
			}
		}
		internal virtual System.Windows.Forms.ToolStripSeparator ToolStripSeparator1 {
			get { return _ToolStripSeparator1; }
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)] set {
				this._ToolStripSeparator1 = value;
			}
		}
		internal virtual System.Windows.Forms.ToolStripButton tlbEllipse {
			get { return _tlbEllipse; }
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)] set {
				System.EventHandler EventHandler = new System.EventHandler(this.tlbEllipse_Click);
				if (this._tlbEllipse != null) {
					this._tlbEllipse.Click -= EventHandler;
				}
				this._tlbEllipse = value;
				if (this._tlbEllipse != null) {
					this._tlbEllipse.Click += EventHandler;
				}
			}
		}
		internal virtual System.Windows.Forms.ToolStripButton tlbRectangle {
			get { return _tlbRectangle; }
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)] set {
				System.EventHandler EventHandler = new System.EventHandler(this.tlbRectangle_Click);
				if (this._tlbRectangle != null) {
					this._tlbRectangle.Click -= EventHandler;
				}
				this._tlbRectangle = value;
				if (this._tlbRectangle != null) {
					this._tlbRectangle.Click += EventHandler;
				}
			}
		}
		internal virtual System.Windows.Forms.ToolStripButton tlbPolygon {
			get { return _tlbPolygon; }
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)] set {
				System.EventHandler EventHandler = new System.EventHandler(this.tlbPolygon_Click);
				if (this._tlbPolygon != null) {
					this._tlbPolygon.Click -= EventHandler;
				}
				this._tlbPolygon = value;
				if (this._tlbPolygon != null) {
					this._tlbPolygon.Click += EventHandler;
				}
			}
		}
		internal virtual System.Windows.Forms.ToolStripButton tlbLine {
			get { return _tlbLine; }
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)] set {
				System.EventHandler EventHandler = new System.EventHandler(this.tlbLine_Click);
				if (this._tlbLine != null) {
					this._tlbLine.Click -= EventHandler;
				}
				this._tlbLine = value;
				if (this._tlbLine != null) {
					this._tlbLine.Click += EventHandler;
				}
			}
		}
		/// <summary>
		/// The strip itself is a LanneTecToolStrip and has no handler here. Its buttons are reached
		/// through their own properties.
		/// </summary>
		internal virtual LanneTecToolStrip tlsPaintingTools {
			get { return _tlsPaintingTools; }
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)] set {
				this._tlsPaintingTools = value;
			}
		}
		internal virtual System.Windows.Forms.ToolStripButton tlbPen {
			get { return _tlbPen; }
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)] set {
				System.EventHandler EventHandler = new System.EventHandler(this.tlbPen_Click);
				if (this._tlbPen != null) {
					this._tlbPen.Click -= EventHandler;
				}
				this._tlbPen = value;
				if (this._tlbPen != null) {
					this._tlbPen.Click += EventHandler;
				}
			}
		}
		internal virtual System.Windows.Forms.ToolStripSeparator ToolStripSeparator2 {
			get { return _ToolStripSeparator2; }
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)] set {
				this._ToolStripSeparator2 = value;
			}
		}
		internal virtual System.Windows.Forms.ToolStripButton tlbRectangleSelect {
			get { return _tlbRectangleSelect; }
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)] set {
				System.EventHandler EventHandler = new System.EventHandler(this.tlbRectangleSelect_Click);
				if (this._tlbRectangleSelect != null) {
					this._tlbRectangleSelect.Click -= EventHandler;
				}
				this._tlbRectangleSelect = value;
				if (this._tlbRectangleSelect != null) {
					this._tlbRectangleSelect.Click += EventHandler;
				}
			}
		}
		internal virtual System.Windows.Forms.ToolStripSeparator ToolStripSeparator5 {
			get { return _ToolStripSeparator5; }
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)] set {
				this._ToolStripSeparator5 = value;
			}
		}
		internal virtual System.Windows.Forms.ToolStripButton tlbFreeHandSelect {
			get { return _tlbFreeHandSelect; }
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)] set {
				System.EventHandler EventHandler = new System.EventHandler(this.tlbFreeHandSelect_Click);
				if (this._tlbFreeHandSelect != null) {
					this._tlbFreeHandSelect.Click -= EventHandler;
				}
				this._tlbFreeHandSelect = value;
				if (this._tlbFreeHandSelect != null) {
					this._tlbFreeHandSelect.Click += EventHandler;
				}
			}
		}
		/// <summary>
		/// Opening is a CancelEventHandler, so SelectionMenu_Opening can set Cancel on its argument
		/// to keep the menu from showing.
		/// </summary>
		internal virtual System.Windows.Forms.ContextMenuStrip SelectionMenu {
			get { return _SelectionMenu; }
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)] set {
				System.ComponentModel.CancelEventHandler EventHandler = new System.ComponentModel.CancelEventHandler(this.SelectionMenu_Opening);
				if (this._SelectionMenu != null) {
					this._SelectionMenu.Opening -= EventHandler;
				}
				this._SelectionMenu = value;
				if (this._SelectionMenu != null) {
					this._SelectionMenu.Opening += EventHandler;
				}
			}
		}
		/// <summary>
		/// Copy, Cut and Delete each own a separate Click handler. Changing one of these items does
		/// not affect the wiring of the others.
		/// </summary>
		internal virtual System.Windows.Forms.ToolStripMenuItem CopyToolStripMenuItem {
			get { return _CopyToolStripMenuItem; }
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)] set {
				System.EventHandler EventHandler = new System.EventHandler(this.CopyToolStripMenuItem_Click);
				if (this._CopyToolStripMenuItem != null) {
					this._CopyToolStripMenuItem.Click -= EventHandler;
				}
				this._CopyToolStripMenuItem = value;
				if (this._CopyToolStripMenuItem != null) {
					this._CopyToolStripMenuItem.Click += EventHandler;
				}
			}
		}
		internal virtual System.Windows.Forms.ToolStripMenuItem CutToolStripMenuItem {
			get { return _CutToolStripMenuItem; }
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)] set {
				System.EventHandler EventHandler = new System.EventHandler(this.CutToolStripMenuItem_Click);
				if (this._CutToolStripMenuItem != null) {
					this._CutToolStripMenuItem.Click -= EventHandler;
				}
				this._CutToolStripMenuItem = value;
				if (this._CutToolStripMenuItem != null) {
					this._CutToolStripMenuItem.Click += EventHandler;
				}
			}
		}
		internal virtual System.Windows.Forms.ToolStripMenuItem DeleteToolStripMenuItem {
			get { return _DeleteToolStripMenuItem; }
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)] set {
				System.EventHandler EventHandler = new System.EventHandler(this.DeleteToolStripMenuItem_Click);
				if (this._DeleteToolStripMenuItem != null) {
					this._DeleteToolStripMenuItem.Click -= EventHandler;
				}
				this._DeleteToolStripMenuItem = value;
				if (this._DeleteToolStripMenuItem != null) {
					this._DeleteToolStripMenuItem.Click += EventHandler;
				}
			}
		}
		/// <summary>
		/// A second context menu with its own Opening handler, separate from the handler on
		/// SelectionMenu.
		/// </summary>
		internal virtual System.Windows.Forms.ContextMenuStrip ImageMenu {
			get { return _ImageMenu; }
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)] set {
				System.ComponentModel.CancelEventHandler EventHandler = new System.ComponentModel.CancelEventHandler(this.ImageMenu_Opening);
				if (this._ImageMenu != null) {
					this._ImageMenu.Opening -= EventHandler;
				}
				this._ImageMenu = value;
				if (this._ImageMenu != null) {
					this._ImageMenu.Opening += EventHandler;
				}
			}
		}
		/// <summary>
		/// This paste item is the only paste entry wired in this class, and it is bound to
		/// PasteToolStripMenuItem1_Click.
		/// </summary>
		internal virtual System.Windows.Forms.ToolStripMenuItem PasteToolStripMenuItem1 {
			get { return _PasteToolStripMenuItem1; }
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)] set {
				System.EventHandler EventHandler = new System.EventHandler(this.PasteToolStripMenuItem1_Click);
				if (this._PasteToolStripMenuItem1 != null) {
					this._PasteToolStripMenuItem1.Click -= EventHandler;
				}
				this._PasteToolStripMenuItem1 = value;
				if (this._PasteToolStripMenuItem1 != null) {
					this._PasteToolStripMenuItem1.Click += EventHandler;
				}
			}
		}
		/// <summary>
		/// No handler is wired. Tips are stored per ToolTip instance, so tips registered on an old
		/// instance are not carried over when a new one is assigned.
		/// </summary>
		internal virtual System.Windows.Forms.ToolTip DescToolTip {
			get { return _DescToolTip; }
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)] set {
				this._DescToolTip = value;
			}
		}
		internal virtual System.Windows.Forms.RadioButton rdbGradientNone {
			get { return _rdbGradientNone; }
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)] set {
				this._rdbGradientNone = value;
			}
		}
		/// <summary>
		/// A Windows Forms Timer raises Tick on the UI thread, and only while Enabled is true. That
		/// lets tmrSelection_Tick touch controls directly.
		/// </summary>
		internal virtual System.Windows.Forms.Timer tmrSelection {
			get { return _tmrSelection; }
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)] set {
				System.EventHandler EventHandler = new System.EventHandler(this.tmrSelection_Tick);
				if (this._tmrSelection != null) {
					this._tmrSelection.Tick -= EventHandler;
				}
				this._tmrSelection = value;
				if (this._tmrSelection != null) {
					this._tmrSelection.Tick += EventHandler;
				}
			}
		}
		internal virtual System.Windows.Forms.ToolStripButton tlbText {
			get { return _tlbText; }
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)] set {
				System.EventHandler EventHandler = new System.EventHandler(this.tlbText_Click);
				if (this._tlbText != null) {
					this._tlbText.Click -= EventHandler;
				}
				this._tlbText = value;
				if (this._tlbText != null) {
					this._tlbText.Click += EventHandler;
				}
			}
		}
		internal virtual System.Windows.Forms.GroupBox grpFont {
			get { return _grpFont; }
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)] set {
				this._grpFont = value;
			}
		}
		/// <summary>
		/// SelectedIndexChanged fires when the selection changes, including when code sets
		/// SelectedIndex. Picking the same entry again raises nothing.
		/// </summary>
		internal virtual System.Windows.Forms.ComboBox cmbFont {
			get { return _cmbFont; }
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)] set {
				System.EventHandler EventHandler = new System.EventHandler(this.cmbFont_SelectedIndexChanged);
				if (this._cmbFont != null) {
					this._cmbFont.SelectedIndexChanged -= EventHandler;
				}
				this._cmbFont = value;
				if (this._cmbFont != null) {
					this._cmbFont.SelectedIndexChanged += EventHandler;
				}
			}
		}
		/// <summary>
		/// The bold, italic and underline boxes have no handler in their setters, unlike
		/// chkDropShadow further down, so toggling them raises nothing through these properties.
		/// </summary>
		internal virtual System.Windows.Forms.CheckBox chkUnderlined {
			get { return _chkUnderlined; }
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)] set {
				this._chkUnderlined = value;
			}
		}
		internal virtual System.Windows.Forms.CheckBox chkItalic {
			get { return _chkItalic; }
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)] set {
				this._chkItalic = value;
			}
		}
		internal virtual System.Windows.Forms.CheckBox chkBold {
			get { return _chkBold; }
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)] set {
				this._chkBold = value;
			}
		}
		internal virtual System.Windows.Forms.ToolStripSeparator ToolStripSeparator6 {
			get { return _ToolStripSeparator6; }
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)] set {
				this._ToolStripSeparator6 = value;
			}
		}
		/// <summary>
		/// Each of these two menu items binds its own Click handler:
		/// HorizontalToolStripMenuItem_Click here and VertikalToolStripMenuItem_Click next.
		/// </summary>
		internal virtual System.Windows.Forms.ToolStripMenuItem HorizontalToolStripMenuItem {
			get { return _HorizontalToolStripMenuItem; }
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)] set {
				System.EventHandler EventHandler = new System.EventHandler(this.HorizontalToolStripMenuItem_Click);
				if (this._HorizontalToolStripMenuItem != null) {
					this._HorizontalToolStripMenuItem.Click -= EventHandler;
				}
				this._HorizontalToolStripMenuItem = value;
				if (this._HorizontalToolStripMenuItem != null) {
					this._HorizontalToolStripMenuItem.Click += EventHandler;
				}
			}
		}
		internal virtual System.Windows.Forms.ToolStripMenuItem VertikalToolStripMenuItem {
			get { return _VertikalToolStripMenuItem; }
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)] set {
				System.EventHandler EventHandler = new System.EventHandler(this.VertikalToolStripMenuItem_Click);
				if (this._VertikalToolStripMenuItem != null) {
					this._VertikalToolStripMenuItem.Click -= EventHandler;
				}
				this._VertikalToolStripMenuItem = value;
				if (this._VertikalToolStripMenuItem != null) {
					this._VertikalToolStripMenuItem.Click += EventHandler;
				}
			}
		}
		internal virtual System.Windows.Forms.ToolStripSeparator ToolStripSeparator7 {
			get { return _ToolStripSeparator7; }
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)] set {
				this._ToolStripSeparator7 = value;
			}
		}
		/// <summary>
		/// No click handler is attached here. The handlers sit on Rotate90, Rotate180 and Rotate270
		/// below.
		/// </summary>
		internal virtual System.Windows.Forms.ToolStripMenuItem RotateToolStripMenuItem {
			get { return _RotateToolStripMenuItem; }
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)] set {
				this._RotateToolStripMenuItem = value;
			}
		}
		internal virtual System.Windows.Forms.ToolStripMenuItem Rotate90 {
			get { return _Rotate90; }
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)] set {
				System.EventHandler EventHandler = new System.EventHandler(this.Rotate90_Click);
				if (this._Rotate90 != null) {
					this._Rotate90.Click -= EventHandler;
				}
				this._Rotate90 = value;
				if (this._Rotate90 != null) {
					this._Rotate90.Click += EventHandler;
				}
			}
		}
		internal virtual System.Windows.Forms.ToolStripMenuItem Rotate180 {
			get { return _Rotate180; }
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)] set {
				System.EventHandler EventHandler = new System.EventHandler(this.Rotate180_Click);
				if (this._Rotate180 != null) {
					this._Rotate180.Click -= EventHandler;
				}
				this._Rotate180 = value;
				if (this._Rotate180 != null) {
					this._Rotate180.Click += EventHandler;
				}
			}
		}
		internal virtual System.Windows.Forms.ToolStripMenuItem Rotate270 {
			get { return _Rotate270; }
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)] set {
				System.EventHandler EventHandler = new System.EventHandler(this.Rotate270_Click);
				if (this._Rotate270 != null) {
					this._Rotate270.Click -= EventHandler;
				}
				this._Rotate270 = value;
				if (this._Rotate270 != null) {
					this._Rotate270.Click += EventHandler;
				}
			}
		}
		/// <summary>
		/// CheckedChanged fires on both checking and unchecking, and when code sets Checked, so the
		/// handler sees every state change.
		/// </summary>
		internal virtual System.Windows.Forms.CheckBox chkDropShadow {
			get { return _chkDropShadow; }
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)] set {
				System.EventHandler EventHandler = new System.EventHandler(this.chkDropShadow_CheckedChanged);
				if (this._chkDropShadow != null) {
					this._chkDropShadow.CheckedChanged -= EventHandler;
				}
				this._chkDropShadow = value;
				if (this._chkDropShadow != null) {
					this._chkDropShadow.CheckedChanged += EventHandler;
				}
			}
		}
		internal virtual System.Windows.Forms.ToolStripSeparator ToolStripSeparator8 {
			get { return _ToolStripSeparator8; }
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)] set {
				this._ToolStripSeparator8 = value;
			}
		}
		/// <summary>
		/// The three zoom buttons each bind a separate handler: tlbZoomNone_Click, tlbZoom2X_Click
		/// and tlbZoom4X_Click.
		/// </summary>
		internal virtual System.Windows.Forms.ToolStripButton tlbZoomNone {
			get { return _tlbZoomNone; }
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)] set {
				System.EventHandler EventHandler = new System.EventHandler(this.tlbZoomNone_Click);
				if (this._tlbZoomNone != null) {
					this._tlbZoomNone.Click -= EventHandler;
				}
				this._tlbZoomNone = value;
				if (this._tlbZoomNone != null) {
					this._tlbZoomNone.Click += EventHandler;
				}
			}
		}
		internal virtual System.Windows.Forms.ToolStripButton tlbZoom2X {
			get { return _tlbZoom2X; }
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)] set {
				System.EventHandler EventHandler = new System.EventHandler(this.tlbZoom2X_Click);
				if (this._tlbZoom2X != null) {
					this._tlbZoom2X.Click -= EventHandler;
				}
				this._tlbZoom2X = value;
				if (this._tlbZoom2X != null) {
					this._tlbZoom2X.Click += EventHandler;
				}
			}
		}
		internal virtual System.Windows.Forms.ToolStripButton tlbZoom4X {
			get { return _tlbZoom4X; }
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)] set {
				System.EventHandler EventHandler = new System.EventHandler(this.tlbZoom4X_Click);
				if (this._tlbZoom4X != null) {
					this._tlbZoom4X.Click -= EventHandler;
				}
				this._tlbZoom4X = value;
				if (this._tlbZoom4X != null) {
					this._tlbZoom4X.Click += EventHandler;
				}
			}
		}
		internal virtual System.Windows.Forms.ToolStripButton tlbImageImport {
			get { return _tlbImageImport; }
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)] set {
				System.EventHandler EventHandler = new System.EventHandler(this.tlbImageImport_Click);
				if (this._tlbImageImport != null) {
					this._tlbImageImport.Click -= EventHandler;
				}
				this._tlbImageImport = value;
				if (this._tlbImageImport != null) {
					this._tlbImageImport.Click += EventHandler;
				}
			}
		}
		/// <summary>
		/// This ImageComboBox has no handler wired, and cmbImageTexture follows the same bare
		/// store-only pattern.
		/// </summary>
		internal virtual ImageComboBox cmbTexture {
			get { return _cmbTexture; }
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)] set {
				this._cmbTexture = value;
			}
		}
		/// <summary>
		/// Replace-color has its own handler, separate from the bucket and pipette buttons.
		/// </summary>
		internal virtual System.Windows.Forms.ToolStripButton tlbReplaceColor {
			get { return _tlbReplaceColor; }
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)] set {
				System.EventHandler EventHandler = new System.EventHandler(this.tlbReplaceColor_Click);
				if (this._tlbReplaceColor != null) {
					this._tlbReplaceColor.Click -= EventHandler;
				}
				this._tlbReplaceColor = value;
				if (this._tlbReplaceColor != null) {
					this._tlbReplaceColor.Click += EventHandler;
				}
			}
		}
		internal virtual ImageComboBox cmbImageTexture {
			get { return _cmbImageTexture; }
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)] set {
				this._cmbImageTexture = value;
			}
		}
		
		/// <summary>
		/// Returns the live window, creating it when none exists or when the last one was disposed.
		/// The pic argument matters only on creation: calling getInstance(b) while a window built
		/// with picture a is alive returns that window, still tied to a. LoadSettings runs right
		/// after construction and is skipped on later calls, so settings load once per new window.
		/// </summary>
		public static frmLanneTecPaint getInstance(FrmBild pic = null)
		{
			// IsDisposed catches a window that was closed and disposed but is still referenced by
			// _instance. Without this check, the caller would receive a disposed form.
			if (_instance == null || _instance.IsDisposed) {
				// pic is passed by ref, so the constructor can replace this local parameter. The
				// caller's own variable is not affected, because its value was copied into pic.
				_instance = new frmLanneTecPaint(ref pic);
				_instance.LoadSettings();
			}
			return _instance;
		}
		
		/// <summary>
		/// Copies the main dock panel's four side portions into fields so RestoreDockPaneSizes can
		/// put them back later. Nothing is read from this form's own layout.
		/// </summary>
		private void GetDockPaneSizes()
		{
			_PreviousDockLeftPortion = GlobalFile.frmMain0.dockPanel.DockLeftPortion;
			_PreviousDockRightPortion = GlobalFile.frmMain0.dockPanel.DockRightPortion;
			_PreviousDockTopPortion = GlobalFile.frmMain0.dockPanel.DockTopPortion;
			_PreviousDockBottomPortion = GlobalFile.frmMain0.dockPanel.DockBottomPortion;
		}
		
		/// <summary>
		/// Writes back whatever the saved fields hold, so the result is meaningful only after
		/// GetDockPaneSizes has run. Calling it twice just reassigns the same four values.
		/// </summary>
		private void RestoreDockPaneSizes()
		{
			GlobalFile.frmMain0.dockPanel.DockLeftPortion = _PreviousDockLeftPortion;
			GlobalFile.frmMain0.dockPanel.DockRightPortion = _PreviousDockRightPortion;
			GlobalFile.frmMain0.dockPanel.DockTopPortion = _PreviousDockTopPortion;
			GlobalFile.frmMain0.dockPanel.DockBottomPortion = _PreviousDockBottomPortion;
		}
		
		/// <summary>
		/// Indexed images are replaced by a 24-bit RGB copy of the same width and height, and other
		/// pixel formats are left untouched. Expects MyPicture.Image to hold a Bitmap, since the
		/// cast fails for other Image types.
		/// </summary>
		private void CheckPictureFormat()
		{
			Bitmap m_Image = (Bitmap)_pic.MyPicture.Image;
			// GDI+ cannot create a Graphics object on an indexed pixel format, so 1, 4 and 8 bit
			// palette images are converted before drawing. The non-short-circuit | evaluates all
			// three comparisons, which gives the same result as || here.
			if (m_Image.PixelFormat == PixelFormat.Format4bppIndexed | m_Image.PixelFormat == PixelFormat.Format8bppIndexed | m_Image.PixelFormat == PixelFormat.Format1bppIndexed) {
				// Format24bppRgb has no alpha channel, so transparent palette entries do not
				// survive the copy.
				Bitmap bmp = new Bitmap(m_Image.Width, m_Image.Height, PixelFormat.Format24bppRgb);
				Graphics g = Graphics.FromImage(bmp);
				// DrawImage at a point draws at physical size, scaled by the ratio of the two
				// resolutions. Matching the source DPI to the target keeps pixels 1:1. For
				// example, a 1000 pixel wide image at 300 dpi drawn onto a 96 dpi bitmap would
				// otherwise cover only about 320 pixels.
				m_Image.SetResolution(bmp.HorizontalResolution, bmp.VerticalResolution);
				g.DrawImage(m_Image, 0, 0);
				// The Graphics object is released before the bitmap is handed to the picture
				// control.
				g.Dispose();
				m_Image = bmp;
				// The control now holds the converted copy, so later reads of MyPicture.Image
				// return the 24-bit bitmap.
				_pic.MyPicture.Image = m_Image;
			}
		}
		
		/// <summary>
		/// Reverses LockBackgrndLayer: it re-enables Layer0ToolStripMenuItem on the main form and
		/// shows row 0 of the layer grid.
		/// </summary>
		private void UnlockBackgrndLayer()
		{
			GlobalFile.frmMain0.Layer0ToolStripMenuItem.Enabled = true;
			// The layer properties window is consulted only when hasInstance reports that one
			// exists. If none does, only the menu item changes.
			if (frmLayerProperties.hasInstance) {
				frmLayerProperties frmProps = frmLayerProperties.getInstance();
				// If the grid is null or has no rows, the method returns without error, and only
				// the menu item has changed.
				if (frmProps.dgvLayers != null) {
					// Rows[0] on an empty grid would throw ArgumentOutOfRangeException, so
					// RowCount >= 1 guards the index.
					if (frmProps.dgvLayers.RowCount >= 1) {
						frmProps.dgvLayers.Rows[0].Visible = true;
					}
				}
			}
		}
		
		/// <summary>
		/// Mirrors UnlockBackgrndLayer, with false in both places. Neither method counts its calls,
		/// so one Unlock undoes any number of earlier Locks, and the two should stay paired.
		/// </summary>
		private void LockBackgrndLayer()
		{
			GlobalFile.frmMain0.Layer0ToolStripMenuItem.Enabled = false;
			if (frmLayerProperties.hasInstance) {
				frmLayerProperties frmProps = frmLayerProperties.getInstance();
				if (frmProps.dgvLayers != null) {
					if (frmProps.dgvLayers.RowCount >= 1) {
						// Hiding row 0 only removes it from view; the row and its data stay in the
						// grid.
						frmProps.dgvLayers.Rows[0].Visible = false;
					}
				}
			}
		}
	}
	
}
