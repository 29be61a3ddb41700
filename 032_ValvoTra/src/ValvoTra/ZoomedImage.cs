/*
 * Shows an enlarged copy of a FrmBild picture and lets the user move and resize copies of its Feld
 * controls on a grid that follows the zoom factor. The constructor scales the background bitmap
 * and every Feld copy by an integer factor, calls Lock to hide the docking panels and disable
 * editing menus, and wires mouse handlers on the copies and on eight marker labels. Dragging a
 * copy moves it in steps of the zoom factor, and dragging a marker resizes the selected copy
 * (_currentField). Changed copies are collected in _updateFields, and AcceptChanges divides their
 * geometry back by the factor and writes it to the matching originals by FeldNummer. Unlock
 * restores the panels and menus, and SetFactor, SetLayer and the select methods act on the same
 * shared selection and marker state.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Drawing.Imaging;
using System.Windows.Forms;
using WeifenLuo.WinFormsUI.Docking;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;

namespace ValvoTra
{
	/// <summary>
	/// The Controls collection holds two kinds of children, the eight marker labels and the scaled
	/// Feld copies; handlers tell them apart by type (Label or Feld).
	/// </summary>
	public class ZoomedImage : PictureBox
	{
		/// <summary>
		/// Source picture form: MyPicture supplies the original image and original Feld controls,
		/// and it also provides activation, scrolling, the marker template and UsedFieldNumberList.
		/// </summary>
		private FrmBild _pic;
		/// <summary>
		/// Selected zoomed copy that the markers, keyboard moves and resize handlers act on; null
		/// means nothing is selected and the marker handlers do nothing.
		/// </summary>
		private Feld _currentField;
		/// <summary>
		/// Current integer scale; it is also the grid step in zoomed pixels for dragging, arrow-key
		/// moves and AlignFieldToGrid.
		/// </summary>
		private int _zoomFactor;
		/// <summary>
		/// Has two meanings: during a field drag it is the negative screen origin of _pic minus the
		/// grab point (Mouse_Down), and during a marker drag it is the marker location at mouse
		/// down (Marker_MouseDown).
		/// </summary>
		private Point _offset;
		/// <summary>
		/// Press point inside the dragged marker, subtracted from the cursor in Marker_MouseMove so
		/// the marker does not jump to the cursor's tip.
		/// </summary>
		private Point _CursorOffset;
		/// <summary>
		/// Zoomed copies whose position or size changed; only these are written back by
		/// AcceptChanges, and Contains checks keep each copy listed once.
		/// </summary>
		private List<Feld> _updateFields;
		/// <summary>
		/// These three hold the dock states captured by Lock, which Unlock puts back.
		/// </summary>
		private DockState _PropertyDockState;
		private DockState _ToolBoxDockState;
		private DockState _FieldExplorerDockState;
		/// <summary>
		/// Resize handles named by position (T/M/B for top, middle, bottom and L/M/R for left,
		/// middle, right); the handlers compare these Name strings.
		/// </summary>
		private Label marker_TL;
		private Label marker_TM;
		private Label marker_TR;
		private Label marker_BL;
		private Label marker_BM;
		private Label marker_BR;
		private Label marker_ML;
		private Label marker_MR;
		/// <summary>
		/// Records how the shared fieldProperties list was last ordered, so
		/// SelectNextFieldByPosition can skip re-sorting; any move or resize sets it back to
		/// NotSorted.
		/// </summary>
		private FieldSortMode _fieldssorted;
		/// <summary>
		/// Last marker position applied in Marker_MouseMove; a mouse move that yields the same
		/// point is ignored.
		/// </summary>
		private Point nn;

		/// <summary>
		/// The order matters: the size must be set before SetImage, _pic before SetImage and
		/// InitMarkers, and the markers must exist before the Feld copies are added.
		/// </summary>
		public ZoomedImage(FrmBild pic, int factor)
		{
			this.MouseDoubleClick += ZoomedImage_MouseDoubleClick;
			this.MouseDown += ZoomedImage_MouseDown;
			this.MouseEnter += ZoomedImage_MouseEnter;
			this.MouseMove += ZoomedImage_MouseMove;
			this.PreviewKeyDown += ZoomedImage_PreviewKeyDown;
			// The bitmap built by SetImage has exactly the control's size, so the stretch mode
			// draws it at 1:1.
			SizeMode = PictureBoxSizeMode.StretchImage;
			this.Name = "ZOOMEDIMAGE";
			// checked makes an overflowing size throw OverflowException rather than wrap; for
			// example, a 640x480 image with factor 3 gives a 1920x1440 control.
			this.Width = checked(pic.MyPicture.Image.Width * factor);
			this.Height = checked(pic.MyPicture.Image.Height * factor);
			_zoomFactor = factor;
			_pic = pic;
			// Draws the scaled background from the source image at the size just set.
			SetImage();
			// Add _marker on top
			_updateFields = new List<Feld>();
			// A control added later sits behind earlier ones in z-order, so creating the markers
			// before adding any copy keeps them above the fields.
			InitMarkers();

			// Saves and hides the docking panels and disables editing menus until Unlock is
			// called.
			Lock();
			// Only Feld controls are copied; the originals stay on MyPicture unchanged and are the
			// write-back targets of AcceptChanges.
			foreach (Control c in pic.MyPicture.Controls)
			{
				if (c is Feld)
				{
					// We have to iterate here explicitly, as you cant cast to another type in a for x each loop.
					// All controls of the original image are moved to the new one, there they are simulated by copies
                    Feld f = (Feld)c;
					// From here on only ftmp is scaled, wired and added; f is read only for its
					// number and its original geometry.
					Feld ftmp = Feld.ofType(ref f);  // Get the correct class, VB6 equiv feature
					f.Copy(ref ftmp);
                    Feld fc = ftmp;  // That what we work on

					// Width and height are multiplied by the factor in every branch, but
					// Feld_KreisZeiger is sized through ForceSize, and Container calls
					// EnableResize before its size is set.
					if (fc is Feld_KreisZeiger)
					{
                        checked { ((Feld_KreisZeiger)fc).ForceSize(fc.Width * factor, fc.Height * factor); }
					}
					else if (fc is Container)
					{
						((Container)fc).EnableResize();
                        checked { fc.Width = fc.Width * factor; }
                        checked { fc.Height = fc.Height * factor; }
                    }
					else
					{
                        checked { fc.Width = fc.Width * factor; }
                        checked { fc.Height = fc.Height * factor; }
                    }
                    // Position is scaled as well, so a field at (10,20) with factor 4 lands at
                    // (40,80) on the zoomed surface.
                    checked { fc.Left = fc.Left * factor; }
                    checked { fc.Top = fc.Top * factor; }

					fc.f = f.FeldNummer;  // only needed to find the backup field
					// At this point the backups hold the unzoomed original geometry;
					// Marker_MouseDown later overwrites them with zoomed values before a resize.
					fc.BackupPosition = new Point(f.Left, f.Top);
					fc.BackupSize = new Size(f.Width, f.Height);

                    // A field on a numbered layer follows that layer's isVisible flag. A layer 0
                    // field is visible if any entry from index 1 upward is visible, and it stays
                    // hidden when Layers has only one entry, because the loop then never runs.
                    if (fc.Layer > 0)
                    {
                        fc.Visible = GlobalFile.Layers[fc.Layer].isVisible;
                    }
                    else
                    {
                        bool visible = false;
                        int low = 1;
                        int high = checked(GlobalFile.Layers.Length - 1);
                        int idx;
                        for (idx = low; idx <= high; idx = checked(idx + 1))
                        {
                            if (GlobalFile.Layers[idx].isVisible)
                            {
                                visible = true;
                                break;
                            }
                        }
                        fc.Visible = visible;
                    }

					// Only the first font in pr_Sprache is scaled, for example 8 pt with factor 3
					// becomes 24 pt; a null or empty list is left as it is.
					if (fc.pr_Sprache != null && fc.pr_Sprache.Count >= 1)
					{
                        checked { fc.pr_Sprache[0] = new Font(fc.pr_Sprache[0].Name, (float)(fc.pr_Sprache[0].Size * factor), fc.pr_Sprache[0].Style, fc.pr_Sprache[0].Unit); }
					}

					// These handlers make drags and double-clicks on a copy act on this zoomed
					// view instead of the source picture.
					fc.MouseDown += Mouse_Down;
					fc.MouseMove += Mouse_Move;
					fc.MouseUp += Mouse_Up;
					fc.MouseEnter += Mouse_Enter;
					fc.MouseDoubleClick += Mouse_DoubleClick;

                    fc = null;

					// The copy is appended after the markers, so it lies beneath them in z-order.
					Controls.Add(ftmp);
				}
			}
		}
		public int ZoomFactor
		{
			get
			{
				return _zoomFactor;
			}
		}
		/// <summary>
		/// The eight handles are always shown or hidden together.
		/// </summary>
		private void SetMarkerVisibility(bool visible)
		{
			marker_TL.Visible = visible;
			marker_TM.Visible = visible;
			marker_TR.Visible = visible;
			marker_BL.Visible = visible;
			marker_BM.Visible = visible;
			marker_BR.Visible = visible;
			marker_ML.Visible = visible;
			marker_MR.Visible = visible;
		}
		/// <summary>
		/// Places the handles just outside the field's rectangle in this control's client
		/// coordinates: corner handles sit diagonally outside the corners and middle handles are
		/// centred on an edge. With Left 40, Width 20 and marker width 6, TL.Left is 34, TM.Left is
		/// Round(40+10-3) = 47 and TR.Left is 60.
		/// </summary>
		private void SetMarker(Feld f)
		{
			marker_TL.Left = checked(f.Left - marker_TL.Width);
			marker_TL.Top = checked(f.Top - marker_TL.Height);
			// Math.Round by default rounds a midpoint to even, so a centre of 46.5 becomes 46.
			marker_TM.Left = checked((int)Math.Round(f.Left + f.Width / 2.0 - marker_TM.Width / 2.0));
			marker_TM.Top = checked(f.Top - marker_TM.Height);
			marker_TR.Left = checked(f.Left + f.Width);
			marker_TR.Top = checked(f.Top - marker_TR.Height);
			marker_BL.Left = checked(f.Left - marker_BL.Width);
			marker_BL.Top = checked(f.Top + f.Height);
			marker_BM.Left = checked((int)Math.Round(f.Left + f.Width / 2.0 - marker_BM.Width / 2.0));
			marker_BM.Top = checked(f.Top + f.Height);
			marker_BR.Left = checked(f.Left + f.Width);
			marker_BR.Top = checked(f.Top + f.Height);
			marker_ML.Left = checked(f.Left - marker_ML.Width);
			marker_ML.Top = checked((int)Math.Round(f.Top + f.Height / 2.0 - marker_ML.Height / 2.0));
			marker_MR.Left = checked(f.Left + f.Width);
			marker_MR.Top = checked((int)Math.Round(f.Top + f.Height / 2.0 - marker_MR.Height / 2.0));
		}
		/// <summary>
		/// Builds the handles as bordered labels whose colour and size are copied from
		/// _pic.ObjectMarker_Left_Bottom, parents them to this control, keeps them hidden until a
		/// field is selected, and routes all of them to shared handlers that branch on Name.
		/// </summary>
		private void InitMarkers()
		{
			marker_TL = new Label();
			marker_TM = new Label();
			marker_TR = new Label();
			marker_BL = new Label();
			marker_BM = new Label();
			marker_BR = new Label();
			marker_ML = new Label();
			marker_MR = new Label();
			marker_TL.Name = "marker_TL";
			marker_TM.Name = "marker_TM";
			marker_TR.Name = "marker_TR";
			marker_BL.Name = "marker_BL";
			marker_BM.Name = "marker_BM";
			marker_BR.Name = "marker_BR";
			marker_ML.Name = "marker_ML";
			marker_MR.Name = "marker_MR";
			// Setting Parent adds the label to this control's Controls collection, which is why
			// later loops over Controls must filter for Feld.
			marker_TL.Parent = this;
			marker_TM.Parent = this;
			marker_TR.Parent = this;
			marker_BL.Parent = this;
			marker_BM.Parent = this;
			marker_BR.Parent = this;
			marker_ML.Parent = this;
			marker_MR.Parent = this;
			marker_TL.BorderStyle = BorderStyle.FixedSingle;
			marker_TM.BorderStyle = BorderStyle.FixedSingle;
			marker_TR.BorderStyle = BorderStyle.FixedSingle;
			marker_BL.BorderStyle = BorderStyle.FixedSingle;
			marker_BM.BorderStyle = BorderStyle.FixedSingle;
			marker_BR.BorderStyle = BorderStyle.FixedSingle;
			marker_ML.BorderStyle = BorderStyle.FixedSingle;
			marker_MR.BorderStyle = BorderStyle.FixedSingle;
			// This reads _pic, so the constructor must assign _pic before calling InitMarkers.
			Color BgColor = _pic.ObjectMarker_Left_Bottom.BackColor;
			marker_TL.BackColor = BgColor;
			marker_TM.BackColor = BgColor;
			marker_TR.BackColor = BgColor;
			marker_BL.BackColor = BgColor;
			marker_BM.BackColor = BgColor;
			marker_BR.BackColor = BgColor;
			marker_ML.BackColor = BgColor;
			marker_MR.BackColor = BgColor;
			int markerSize = _pic.ObjectMarker_Left_Bottom.Width;
			marker_TL.Size = new Size(markerSize, markerSize);
			marker_TM.Size = new Size(markerSize, markerSize);
			marker_TR.Size = new Size(markerSize, markerSize);
			marker_BL.Size = new Size(markerSize, markerSize);
			marker_BM.Size = new Size(markerSize, markerSize);
			marker_BR.Size = new Size(markerSize, markerSize);
			marker_ML.Size = new Size(markerSize, markerSize);
			marker_MR.Size = new Size(markerSize, markerSize);
			marker_TL.Visible = false;
			marker_TM.Visible = false;
			marker_TR.Visible = false;
			marker_BL.Visible = false;
			marker_BM.Visible = false;
			marker_BR.Visible = false;
			marker_ML.Visible = false;
			marker_MR.Visible = false;
			// Every marker shares the same five handlers; the Name strings set above are the only
			// way they tell the handles apart.
			marker_TL.MouseDown += Marker_MouseDown;
			marker_TM.MouseDown += Marker_MouseDown;
			marker_TR.MouseDown += Marker_MouseDown;
			marker_BL.MouseDown += Marker_MouseDown;
			marker_BM.MouseDown += Marker_MouseDown;
			marker_BR.MouseDown += Marker_MouseDown;
			marker_ML.MouseDown += Marker_MouseDown;
			marker_MR.MouseDown += Marker_MouseDown;
			marker_TL.MouseMove += Marker_MouseMove;
			marker_TM.MouseMove += Marker_MouseMove;
			marker_TR.MouseMove += Marker_MouseMove;
			marker_BL.MouseMove += Marker_MouseMove;
			marker_BM.MouseMove += Marker_MouseMove;
			marker_BR.MouseMove += Marker_MouseMove;
			marker_ML.MouseMove += Marker_MouseMove;
			marker_MR.MouseMove += Marker_MouseMove;
			marker_TL.MouseUp += Marker_MouseUp;
			marker_TM.MouseUp += Marker_MouseUp;
			marker_TR.MouseUp += Marker_MouseUp;
			marker_BL.MouseUp += Marker_MouseUp;
			marker_BM.MouseUp += Marker_MouseUp;
			marker_BR.MouseUp += Marker_MouseUp;
			marker_ML.MouseUp += Marker_MouseUp;
			marker_MR.MouseUp += Marker_MouseUp;
			marker_TL.MouseEnter += Marker_MouseEnter;
			marker_TM.MouseEnter += Marker_MouseEnter;
			marker_TR.MouseEnter += Marker_MouseEnter;
			marker_BL.MouseEnter += Marker_MouseEnter;
			marker_BM.MouseEnter += Marker_MouseEnter;
			marker_BR.MouseEnter += Marker_MouseEnter;
			marker_ML.MouseEnter += Marker_MouseEnter;
			marker_MR.MouseEnter += Marker_MouseEnter;
			marker_TL.MouseLeave += Marker_MouseLeave;
			marker_TM.MouseLeave += Marker_MouseLeave;
			marker_TR.MouseLeave += Marker_MouseLeave;
			marker_BL.MouseLeave += Marker_MouseLeave;
			marker_BM.MouseLeave += Marker_MouseLeave;
			marker_BR.MouseLeave += Marker_MouseLeave;
			marker_ML.MouseLeave += Marker_MouseLeave;
			marker_MR.MouseLeave += Marker_MouseLeave;
		}
		//Repaint picture without re-creating
		public void UpdateImage()
		{
			// Only the background bitmap is rebuilt; the field copies and markers keep their
			// positions.
			SetImage();
		}
		/// <summary>
		/// Builds a new 24-bit bitmap with the control's current size and draws the source image
		/// scaled into it through GlobalFile.DrawImage; SetFactor and SetLayer call it after a size
		/// or visibility change.
		/// </summary>
		private void SetImage()
		{
			try
			{
				// The previous bitmap is disposed before it is replaced, so each call keeps a
				// single live background bitmap.
				if (Image != null)
				{
					Image.Dispose();
				}
				Image = new Bitmap(checked(this.Width), this.Height, PixelFormat.Format24bppRgb);
				Graphics g = Graphics.FromImage(Image);
				GlobalFile.DrawImage(g, _pic.MyPicture.Image, 0, 0, checked(this.Width), this.Height, false);
				g.Dispose();
			}
			catch (Exception ex)
			{
				// A failure is logged and shown in a message box and is not rethrown, so callers
				// continue as if the redraw had succeeded.
				ProjectData.SetProjectError(ex);
				Exception exc = ex;
                GlobalFile.WriteToErrorLog(exc.ToString());
				Interaction.MsgBox(exc.ToString(), MsgBoxStyle.OkOnly, null);
				ProjectData.ClearProjectError();
			}
		}
		// Sets the zoomfactor mutliplying all dimensions
		public void SetFactor(int factor)
		{
			// Scales everything by the ratio of the new factor to the old one, so an equal factor
			// does nothing. Going from 2 to 3, a width of 400 becomes 600 and a Left of 10 becomes
			// 15; going from 3 to 2, a Left of 7 becomes Round(4.67) = 5, so values are not always
			// exact multiples afterwards.
			if (factor != _zoomFactor)
			{
                checked { this.Width = (int)Math.Round(this.Width * ((double)factor / (double)_zoomFactor)); }
                checked { Height = (int)Math.Round(Height * ((double)factor / (double)_zoomFactor)); }
				// The marker labels are also in Controls but are not Feld, so they are skipped
				// here and repositioned by SetMarker below.
				foreach (Control c in this.Controls)
				{
					if (c is Feld)
					{
						Feld f = (Feld)c;
                        checked { f.Width = (int)Math.Round(f.Width * ((double)factor / (double)_zoomFactor)); }
                        checked { f.Height = (int)Math.Round(f.Height * ((double)factor / (double)_zoomFactor)); }
                        checked { f.Left = (int)Math.Round(f.Left * ((double)factor / (double)_zoomFactor)); }
                        checked { f.Top = (int)Math.Round(f.Top * ((double)factor / (double)_zoomFactor)); }
						if (f.pr_Sprache != null && f.pr_Sprache.Count >= 1)
						{
                            checked { f.pr_Sprache[0] = new Font(f.pr_Sprache[0].Name, (float)(f.pr_Sprache[0].Size * ((double)factor / (double)_zoomFactor)), f.pr_Sprache[0].Style, f.pr_Sprache[0].Unit); }
						}
					}
				}
				// _zoomFactor must be updated only after the loop, because every ratio above
				// divides by the old value.
				_zoomFactor = factor;
				// SetImage runs after the resize so the new bitmap matches the new Width and
				// Height.
				SetImage();
				if (_currentField != null)
				{
					SetMarkerVisibility(false);
					SetMarker(_currentField);
					SetMarkerVisibility(true);
				}
			}
		}
		//Updates picture on normal editor (unzoomed) with current field size and position
		public void AcceptChanges()
		{
			// Only fields recorded in _updateFields are written back. AlignFieldToGrid and
			// Marker_MouseUp add to this list.
			if (_updateFields != null)
			{
				// Each queued copy is matched to an original on MyPicture by FeldNummer and its
				// geometry is divided by the zoom factor; for example, Left 45 with factor 4
				// becomes Round(11.25) = 11. A copy with no matching original is skipped, and the
				// list is not cleared, so another call writes the same values again.
				foreach (Feld fu in _updateFields)
				{
					foreach (Control c in _pic.MyPicture.Controls)
					{
						if (c is Feld && ((Feld)c).FeldNummer == fu.FeldNummer)
						{
							Feld sc = (Feld)c;
                            checked { sc.Left = (int)Math.Round(fu.Left / (double)_zoomFactor); }
                            checked { sc.Top = (int)Math.Round(fu.Top / (double)_zoomFactor); }
                            checked { sc.Width = (int)Math.Round(fu.Width / (double)_zoomFactor); }
                            checked { sc.Height = (int)Math.Round(fu.Height / (double)_zoomFactor); }
							break;
						}
					}
				}
			}
		}
		//Draws the Grid
		private void DrawGrid()
		{
			// Wraps the current background in a FastBitmap, draws grid lines spaced by
			// _zoomFactor, then calls UpdateImage before Unlock in that order.
			Bitmap b = (Bitmap)Image;
			FastBitmap fb = new FastBitmap(ref b);
			Image = b;
			fb.DrawGrid(_zoomFactor);
			fb.UpdateImage();
			fb.Unlock();
		}
		//Getters for inital docking properties
		public DockState PropertyDockState
		{
			// Returns the state captured by Lock, with Unknown already replaced by a default side.
			get
			{
				return _PropertyDockState;
			}
		}
		public DockState ToolboxDockState
		{
			get
			{
				return _ToolBoxDockState;
			}
		}
		public DockState FieldExplorerDockState
		{
			get
			{
				return _FieldExplorerDockState;
			}
		}

		/// <summary>
		/// Captures each docking panel's state and hides it; a panel that is null is skipped and
		/// its saved state keeps its default value. An Unknown state is stored as DockRight
		/// (properties, toolbox) or DockLeft (field explorer), so Unlock never restores Unknown.
		/// </summary>
		private void Lock()
		{
			if (GlobalFile.frmProperties0 != null)
			{
				_PropertyDockState = GlobalFile.frmProperties0.DockState;
				GlobalFile.frmProperties0.DockState = DockState.Hidden;
				if (_PropertyDockState == DockState.Unknown)
				{
					_PropertyDockState = DockState.DockRight;
				}
			}
			if (GlobalFile.frmToolbox0 != null)
			{
				_ToolBoxDockState = GlobalFile.frmToolbox0.DockState;
				GlobalFile.frmToolbox0.DockState = DockState.Hidden;
				if (_ToolBoxDockState == DockState.Unknown)
				{
					_ToolBoxDockState = DockState.DockRight;
				}
			}
			if (GlobalFile.frmFeldExplorer0 != null)
			{
				_FieldExplorerDockState = GlobalFile.frmFeldExplorer0.DockState;
				GlobalFile.frmFeldExplorer0.DockState = DockState.Hidden;
				if (_FieldExplorerDockState == DockState.Unknown)
				{
					_FieldExplorerDockState = DockState.DockLeft;
				}
			}
			// The field and picture editing commands stay disabled, and the appearance items are
			// unchecked, until Unlock re-enables them.
			GlobalFile.frmMain0.Feld_Editieren.Enabled = false;
			GlobalFile.frmMain0.Feld_Neu.Enabled = false;
			GlobalFile.frmMain0.Feld_kopieren.Enabled = false;
			GlobalFile.frmMain0.Feld_Cut.Enabled = false;
			GlobalFile.frmMain0.Feld_Paste.Enabled = false;
			GlobalFile.frmMain0.Feld_Löschen.Enabled = false;
			GlobalFile.frmMain0.Bild_Editieren.Enabled = false;
			GlobalFile.frmMain0.FieldPropertiesToolStripMenuItem.Enabled = false;
			GlobalFile.frmMain0.AppearanceFieldPropertiesToolStripMenuItem.Enabled = false;
			GlobalFile.frmMain0.AppearanceFieldBarToolStripMenuItem.Enabled = false;
			GlobalFile.frmMain0.AppearanceToolboxToolStripMenuItem.Enabled = false;
			GlobalFile.frmMain0.AppearanceFieldPropertiesToolStripMenuItem.Checked = false;
			GlobalFile.frmMain0.AppearanceFieldBarToolStripMenuItem.Checked = false;
			GlobalFile.frmMain0.AppearanceToolboxToolStripMenuItem.Checked = false;
			GlobalFile.frmMain0.PictureEditToolStripMenuItem.Enabled = false;
			GlobalFile.frmMain0.PictureEditStdAppToolStripMenuItem.Enabled = false;
			GlobalFile.frmMain0.PictureMirrorHorizontalToolStripMenuItem.Enabled = false;
			GlobalFile.frmMain0.PictureMirrorVerticalToolStripMenuItem.Enabled = false;
		}
		/// <summary>
		/// Restores the windows and menus only when no frmLanneTecPaint instance is open, so the
		/// paint editor's locked state stays as it is.
		/// </summary>
		public void Unlock()
		{
			// VB6: no multi instance on zoomed image; this is check in .NET version, to make shure to not intefere the paint editor
			if (frmLanneTecPaint.HasInstance() == null)
			{
				// Unlock runs only when no paint editor instance exists. When it runs, it puts
				// back the saved dock states and then re-enables every menu item that Lock
				// disabled.
				if (GlobalFile.frmProperties0 != null)
				{
					GlobalFile.frmProperties0.DockState = _PropertyDockState;
				}
				if (GlobalFile.frmToolbox0 != null)
				{
					GlobalFile.frmToolbox0.DockState = _ToolBoxDockState;
				}
				if (GlobalFile.frmFeldExplorer0 != null)
				{
					GlobalFile.frmFeldExplorer0.DockState = _FieldExplorerDockState;
				}
				GlobalFile.frmMain0.Feld_Editieren.Enabled = true;
				GlobalFile.frmMain0.Feld_Neu.Enabled = true;
				GlobalFile.frmMain0.Feld_kopieren.Enabled = true;
				GlobalFile.frmMain0.Feld_Cut.Enabled = true;
				GlobalFile.frmMain0.Feld_Paste.Enabled = true;
				GlobalFile.frmMain0.Feld_Löschen.Enabled = true;
				GlobalFile.frmMain0.Bild_Editieren.Enabled = true;
				GlobalFile.frmMain0.FieldPropertiesToolStripMenuItem.Enabled = true;
				GlobalFile.frmMain0.AppearanceFieldPropertiesToolStripMenuItem.Enabled = true;
				GlobalFile.frmMain0.AppearanceFieldBarToolStripMenuItem.Enabled = true;
				GlobalFile.frmMain0.AppearanceToolboxToolStripMenuItem.Enabled = true;
				GlobalFile.frmMain0.PictureEditToolStripMenuItem.Enabled = true;
				GlobalFile.frmMain0.PictureEditStdAppToolStripMenuItem.Enabled = true;
				GlobalFile.frmMain0.PictureMirrorHorizontalToolStripMenuItem.Enabled = true;
				GlobalFile.frmMain0.PictureMirrorVerticalToolStripMenuItem.Enabled = true;
				// The check marks are derived from the restored dock states, not from what was
				// checked before Lock, so a panel that was hidden stays unchecked.
				if (GlobalFile.frmProperties0 != null && GlobalFile.frmProperties0.DockState != DockState.Hidden)
				{
					GlobalFile.frmMain0.FieldPropertiesToolStripMenuItem.Checked = true;
				}
				if (GlobalFile.frmProperties0 != null && GlobalFile.frmProperties0.DockState != DockState.Hidden)
				{
					GlobalFile.frmMain0.AppearanceFieldPropertiesToolStripMenuItem.Checked = true;
					GlobalFile.frmProperties0.Activate();
				}
				if (GlobalFile.frmFeldExplorer0 != null && GlobalFile.frmFeldExplorer0.DockState != DockState.Hidden)
				{
					GlobalFile.frmMain0.AppearanceFieldBarToolStripMenuItem.Checked = true;
				}
				if (GlobalFile.frmToolbox0 != null && GlobalFile.frmToolbox0.DockState != DockState.Hidden)
				{
					GlobalFile.frmMain0.AppearanceToolboxToolStripMenuItem.Checked = true;
				}
			}
		}
		/// <summary>
		/// Rounds Left and/or Top to the nearest multiple of _zoomFactor, with a remainder of
		/// exactly half rounding down. With factor 4, Left 42 becomes 40 and Left 43 becomes 44. A
		/// negative value such as -3 has remainder -3 in C#, so it takes the down branch and
		/// becomes -3/4*4 = 0.
		/// </summary>
		private void AlignFieldToGrid(Feld f, GridAlignMode mode)
		{
			// Align to grid
			if (mode == GridAlignMode.Horizontal_Only || mode == GridAlignMode.Horizontal_Vertical)
			{
				if (f.Left % _zoomFactor != 0)
				{
					if (f.Left % _zoomFactor > _zoomFactor / 2.0)
					{
                        checked { f.Left = (f.Left / _zoomFactor + 1) * _zoomFactor; }
                    }
					else
					{
                        // Integer division truncates toward zero, so this gives the lower multiple
                        // for positive values.
                        checked { f.Left = f.Left / _zoomFactor * _zoomFactor; }
                    }
				}
			}
			if (mode == GridAlignMode.Vertical_Only || mode == GridAlignMode.Horizontal_Vertical)
			{
				if (f.Top % _zoomFactor != 0)
				{
					if (f.Top % _zoomFactor > _zoomFactor / 2.0)
					{
                        checked { f.Top = (f.Top / _zoomFactor + 1) * _zoomFactor; }
                    }
					else
					{
                        checked { f.Top = f.Top / _zoomFactor * _zoomFactor; }
                    }
				}
			}
			// The copy is queued only when its position differs from BackupPosition, and Contains
			// keeps duplicates out of the list.
			if (f.Left != f.BackupPosition.X || f.Top != f.BackupPosition.Y)
			{
				if (!_updateFields.Contains(f))
				{
					_updateFields.Add(f);
				}
			}

			// Finishing an alignment also resets the cursor and shows the handles around the
			// field, which is how a drag or resize ends up selected with markers.
			this.Cursor = Cursors.Default;
			SetMarker(f);
			SetMarkerVisibility(true);
		}
		//***************************** Zoomed Fields **************************** 
		private void Mouse_DoubleClick(object sender, MouseEventArgs e)
		{
			// Double-clicking a copy resets the paint editor's zoom to 1 and closes it, if an
			// editor instance exists.
			if (frmLanneTecPaint.HasInstance() != null)
			{
				frmLanneTecPaint.HasInstance().SetZoom(1, -1, -1);
				frmLanneTecPaint.HasInstance().Close();
			}
		}
		private void Mouse_Down(object sender, MouseEventArgs e)
		{
			if (e.Button == MouseButtons.Left && sender is Feld)
			{
				this.Cursor = Cursors.SizeAll;
				SetMarkerVisibility(false);
                // The screen origin of _pic is subtracted with the grab point, so Mouse_Move can
                // add the live screen cursor and get a position inside the picture. With the
                // origin at (100,50) and a press at (5,7) in the field, a cursor at (300,200)
                // gives (195,143) before scrolling.
                checked { _offset.X = 0 - _pic.PointToScreen(new Point(0, 0)).X - e.X; }
                checked { _offset.Y = 0 - _pic.PointToScreen(new Point(0, 0)).Y - e.Y; }
				// The picture form is activated, and the field becomes the selection before any
				// move happens.
				_pic.Activate();
				_currentField = (Feld)sender;
				// Feld_Bezeichnung, Feld_FormFarbSchalter and Makro copies are sent behind the
				// others; every other type comes to the front.
				if (!(sender is Feld_Bezeichnung || sender is Feld_FormFarbSchalter || sender is Makro))
				{
					((Feld)sender).BringToFront();
				}
				else
				{
					((Feld)sender).SendToBack();
				}
			}
		}
		private void Mouse_Move(object sender, MouseEventArgs e)
		{
			// Any left-button drag on a copy moves it; the markers stay hidden from Mouse_Down
			// until Mouse_Up runs AlignFieldToGrid.
			if (e.Button == MouseButtons.Left)
			{
				Point newLocation = new Point(0,0);
                // Adding the scroll offsets turns the visible position into a position on the
                // whole zoomed surface.
                checked { newLocation.X = Cursor.Position.X + _offset.X + _pic.ScrollPanel.HorizontalScroll.Value; }
                checked { newLocation.Y = Cursor.Position.Y + _offset.Y + _pic.ScrollPanel.VerticalScroll.Value; }

				// Each axis moves only when the new coordinate is an exact multiple of
				// _zoomFactor, so with factor 4 the values 198 and 199 are ignored and 200 is
				// applied. The edge clamps below are also reached only on such multiples.
				if (newLocation.X % _zoomFactor == 0)
				{
					// Late binding reads and writes Width and Left by name on the sender. The
					// field moves when it stays fully inside, is pinned to the negative scroll
					// value when left of zero, and is pinned to Width minus its width when it
					// would cross the right edge.
					if (newLocation.X >= 0 && Operators.ConditionalCompareObjectLessEqual(Operators.AddObject(newLocation.X, NewLateBinding.LateGet(sender, null, "Width", new object[0], null, null, null)), this.Width, false))
					{
						NewLateBinding.LateSet(sender, null, "Left", new object[] { newLocation.X }, null, null);
					}
					else if (newLocation.X < 0)
					{
						NewLateBinding.LateSet(sender, null, "Left", new object[] { -_pic.ScrollPanel.HorizontalScroll.Value }, null, null);
					}
					else if (Operators.ConditionalCompareObjectGreater(Operators.AddObject(newLocation.X, NewLateBinding.LateGet(sender, null, "Width", new object[0], null, null, null)), this.Width, false))
					{
						NewLateBinding.LateSet(sender, null, "Left", new object[] { Operators.SubtractObject(this.Width, NewLateBinding.LateGet(sender, null, "Width", new object[0], null, null, null)) }, null, null);
					}
				}
				// The vertical axis follows the same rules, using Top, Height and the vertical
				// scroll value.
				if (newLocation.Y % _zoomFactor == 0)
				{
					if (newLocation.Y >= 0 && Operators.ConditionalCompareObjectLessEqual(Operators.AddObject(newLocation.Y, NewLateBinding.LateGet(sender, null, "Height", new object[0], null, null, null)), this.Height, false))
					{
						NewLateBinding.LateSet(sender, null, "Top", new object[] { newLocation.Y }, null, null);
					}
					else if (newLocation.Y < 0)
					{
						NewLateBinding.LateSet(sender, null, "Top", new object[] { -_pic.ScrollPanel.VerticalScroll.Value }, null, null);
					}
					else if (Operators.ConditionalCompareObjectGreater(Operators.AddObject(newLocation.Y, NewLateBinding.LateGet(sender, null, "Height", new object[0], null, null, null)), this.Height, false))
					{
						NewLateBinding.LateSet(sender, null, "Top", new object[] { Operators.SubtractObject(this.Height, NewLateBinding.LateGet(sender, null, "Height", new object[0], null, null, null)) }, null, null);
					}
				}
				newLocation = default(Point);
				// Positions have changed, so any cached position sort is no longer valid.
				_fieldssorted = FieldSortMode.NotSorted;
			}
		}
		/// <summary>
		/// Moving onto a copy clears a resize cursor that a marker left on this control.
		/// </summary>
		private void Mouse_Enter(object sender, EventArgs e)
		{
			if (this.Cursor != Cursors.Default)
			{
				this.Cursor = Cursors.Default;
			}
		}
		private void Mouse_Up(object sender, MouseEventArgs e)
		{
			if (e.Button == MouseButtons.Left && sender is Feld)
			{
				// Releasing a dragged copy snaps both coordinates, queues it if it moved and shows
				// its markers.
				AlignFieldToGrid((Feld)sender, GridAlignMode.Horizontal_Vertical);
			}
		}
		//***************** Resizing  ***************
		private void Marker_MouseEnter(object sender, EventArgs e)
		{
			// Cursor is an ambient property, so setting it on this control also shows it over
			// child labels that have no cursor of their own. Opposite handles share an arrow, for
			// example TL and BR both get the diagonal NWSE cursor.
			if (sender is Label)
			{
				string name = ((Label)sender).Name;
				if (Operators.CompareString(name, "marker_TL", false) == 0 || Operators.CompareString(name, "marker_BR", false) == 0)
				{
					this.Cursor = Cursors.SizeNWSE;
				}
				else if (Operators.CompareString(name, "marker_TM", false) == 0 || Operators.CompareString(name, "marker_BM", false) == 0)
				{
					this.Cursor = Cursors.SizeNS;
				}
				else if (Operators.CompareString(name, "marker_TR", false) == 0 || Operators.CompareString(name, "marker_BL", false) == 0)
				{
					this.Cursor = Cursors.SizeNESW;
				}
				else if (Operators.CompareString(name, "marker_ML", false) == 0 || Operators.CompareString(name, "marker_MR", false) == 0)
				{
					this.Cursor = Cursors.SizeWE;
				}
			}
		}
		/// <summary>
		/// Leaving a handle always goes back to the default cursor.
		/// </summary>
		private void Marker_MouseLeave(object sender, EventArgs e)
		{
			this.Cursor = Cursors.Default;
		}
		private void Marker_MouseDown(object sender, MouseEventArgs e)
		{
			if (e.Button == MouseButtons.Left && sender is Label)
			{
				if (_currentField != null)
				{
					// These snapshots are the reference for every delta in Marker_MouseMove, so
					// they must be taken here before the first move.
					_offset = ((Label)sender).Location;
					_CursorOffset = e.Location;
					// BackupPosition and BackupSize now hold the zoomed geometry at the start of
					// this resize, replacing the unzoomed values set by the constructor.
					_currentField.BackupPosition = new Point(_currentField.Left, _currentField.Top);
					_currentField.BackupSize = new Size(_currentField.Width, _currentField.Height);
					// The handles are hidden during the resize and shown again by Marker_MouseUp.
					SetMarkerVisibility(false);
				}
			}
		}
		private void Marker_MouseMove(object sender, MouseEventArgs e)
		{
			// Resizing needs a left-button drag, a selected field and a field that is not isFixed;
			// Feld_FormFarbSchalter and Container copies are excluded below.
			if (sender is Label && _currentField != null && e.Button == MouseButtons.Left && !_currentField.isFixed)
			{
				// Resizeable Container
				if (_currentField is Feld_FormFarbSchalter)
				{
					return;
				}
				if (_currentField is Container)
				{
					return;
				}
				Label marker = (Label)sender;

                // The cursor is converted to this control's client coordinates and the grab point
                // is subtracted, which gives the marker's new top-left.
                Point p = this.PointToClient(Cursor.Position);
                checked { p.X -= _CursorOffset.X; }
                checked { p.Y -= _CursorOffset.Y; }

				Point pn = new Point(p.X, p.Y);

				// Repeated moves to the same point are skipped, so each resize step is applied
				// once.
				if (nn != pn)
				{
					nn = pn;
					marker.Location = pn;
					// dx and dy are positive when the handle moved left or up from where it was
					// pressed. Left and top handles add them to the size and subtract them from
					// the position, so the opposite edge stays fixed.
					int dx = _offset.X - marker.Left;
					int dy = _offset.Y - marker.Top;
					string name = marker.Name;
					if (Operators.CompareString(name, "marker_TL", false) == 0)
					{
						// For a TL drag from backup (40,40,80,60) where the marker moves 8 left,
						// dx = 8 and the result is Left 32, Width 88. dx is capped at
						// BackupPosition.X so Left cannot go below 0, and the size changes only
						// while it stays at least twice the zoom factor.
						if (dx > _currentField.BackupPosition.X)
						{
							dx = _currentField.BackupPosition.X;
						}
						if (dy > _currentField.BackupPosition.Y)
						{
							dy = _currentField.BackupPosition.Y;
						}
                        checked { if (_currentField.BackupSize.Width + dx >= 2 * _zoomFactor)
                            {
                                _currentField.Width = _currentField.BackupSize.Width + dx;
                                _currentField.Left = _currentField.BackupPosition.X + dx * -1;
                            } }
                        checked { if (_currentField.BackupSize.Height + dy >= 2 * _zoomFactor)
                            {
                                _currentField.Height = _currentField.BackupSize.Height + dy;
                                _currentField.Top = _currentField.BackupPosition.Y + dy * -1;
                            } }
						_currentField.Refresh();
					}
					else if (Operators.CompareString(name, "marker_ML", false) == 0)
					{
						if (dx > _currentField.BackupPosition.X)
						{
							dx = _currentField.BackupPosition.X;
						}
                        checked { if (_currentField.BackupSize.Width + dx >= 2 * _zoomFactor)
                            {
                                _currentField.Width = _currentField.BackupSize.Width + dx;
                                _currentField.Left = _currentField.BackupPosition.X + dx * -1;
                                _currentField.Refresh();
                            } }
					}
					else if (Operators.CompareString(name, "marker_BL", false) == 0)
					{
						// BL grows to the left like ML and downward by -dy, with dy first limited
						// so the bottom edge cannot pass this control's Height.
						if (dx > _currentField.BackupPosition.X)
						{
							dx = _currentField.BackupPosition.X;
						}
                        // When the new bottom would pass Height, dy is recomputed so the bottom
                        // lands exactly on Height.
                        checked { if (_currentField.BackupSize.Height - dy + _currentField.Top > Height)
                            {
                                dy = (Height - _currentField.Top - _currentField.BackupSize.Height) * -1;
                            } }
                        checked { if (_currentField.BackupSize.Width + dx >= 2 * _zoomFactor)
                            {
                                _currentField.Width = _currentField.BackupSize.Width + dx;
                                _currentField.Left = _currentField.BackupPosition.X + dx * -1;
                            } }
                        checked { if (_currentField.BackupSize.Height + dy * -1 >= 2 * _zoomFactor)
                            {
                                _currentField.Height = _currentField.BackupSize.Height + dy * -1;
                            } }
						_currentField.Refresh();
					}
					else if (Operators.CompareString(name, "marker_TM", false) == 0)
					{
						// If moving the top up would put Top below 0, dy becomes BackupPosition.Y,
						// so Top ends at 0.
						if (_currentField.BackupPosition.Y - dy < 0)
						{
							dy = _currentField.BackupPosition.Y;
						}
                        checked { if (_currentField.BackupSize.Height + dy >= 2 * _zoomFactor)
                            {
                                _currentField.Height = _currentField.BackupSize.Height + dy;
                                _currentField.Top = _currentField.BackupPosition.Y - dy;
                                _currentField.Refresh();
                            } }
					}
					else if (Operators.CompareString(name, "marker_BM", false) == 0)
					{
                        // BM only moves the bottom edge; its height is clamped to this control's
                        // Height, with no minimum size check here.
                        checked { if (_currentField.BackupSize.Height - dy + _currentField.Top > Height)
                            {
                                dy = (Height - _currentField.Top - _currentField.BackupSize.Height) * -1;
                            } }
                        checked { _currentField.Height = _currentField.BackupSize.Height - dy; }
						_currentField.Refresh();
					}
					else if (Operators.CompareString(name, "marker_TR", false) == 0)
					{
                        // TR moves the right edge by -dx (clamped to Width) and the top edge like
                        // TM, keeping the minimum height of two grid steps.
                        checked { if (_currentField.BackupSize.Width - dx + _currentField.Left > Width)
                            {
                                dx = (Width - _currentField.Left - _currentField.BackupSize.Width) * -1;
                            } }
						if (dy > _currentField.BackupPosition.Y)
						{
							dy = _currentField.BackupPosition.Y;
						}
                        checked { _currentField.Width = _currentField.BackupSize.Width - dx; }
                        checked { if (_currentField.BackupSize.Height + dy >= 2 * _zoomFactor)
                            {
                                _currentField.Height = _currentField.BackupSize.Height + dy;
                                _currentField.Top = _currentField.BackupPosition.Y - dy;
                            } }
						_currentField.Refresh();
					}
					else if (Operators.CompareString(name, "marker_MR", false) == 0)
					{
                        // With Width 400, Left 350 and backup width 40, a drag of 20 to the right
                        // (dx = -20) would end at 410, so dx becomes -10 and the right edge stops
                        // at 400.
                        checked { if (_currentField.BackupSize.Width - dx + _currentField.Left > Width)
                            {
                                dx = (Width - _currentField.Left - _currentField.BackupSize.Width) * -1;
                            } }
                        checked { _currentField.Width = _currentField.BackupSize.Width - dx; }
						_currentField.Refresh();
					}
					else if (Operators.CompareString(name, "marker_BR", false) == 0)
					{
                        // BR clamps both far edges to this control's bounds and resizes width and
                        // height with no minimum check.
                        checked { if (_currentField.BackupSize.Width - dx + _currentField.Left > Width)
                            {
                                dx = (Width - _currentField.Left - _currentField.BackupSize.Width) * -1;
                            } }
                        checked { if (_currentField.BackupSize.Height - dy + _currentField.Top > Height)
                            {
                                dy = (Height - _currentField.Top - _currentField.BackupSize.Height) * -1;
                            } }
                        checked { _currentField.Width = _currentField.BackupSize.Width - dx; }
                        checked { _currentField.Height = _currentField.BackupSize.Height - dy; }
						_currentField.Refresh();
					}
				}
				marker = null;
				p = default(Point);
				pn = default(Point);
			}
		}
		//Handle resizing of Object
		private void Marker_MouseUp(object sender, MouseEventArgs e)
		{
			// On release the edges that moved are snapped. Right and bottom edges snap to
			// multiples of GlobalFile.RasterAbstand, while left and top edges go through
			// AlignFieldToGrid (multiples of _zoomFactor), and the far edge is then restored so
			// only the dragged side moves.
			if (e.Button == MouseButtons.Left && sender is Label && _currentField != null)
			{
				_fieldssorted = FieldSortMode.NotSorted;
				string name = ((Label)sender).Name;
				if (Operators.CompareString(name, "marker_BR", false) == 0)
				{
                    // With RasterAbstand 8, Left 40 and Width 53, the right edge 93 has remainder
                    // 5 > 4, so Width becomes 12*8 - 40 = 56 and the edge lands on 96. A
                    // RasterAbstand of 0 throws DivideByZeroException.
                    checked { int clippx = (_currentField.Left + _currentField.Width) % GlobalFile.RasterAbstand;
                        int clippy = (_currentField.Top + _currentField.Height) % GlobalFile.RasterAbstand;
                        if (clippx != 0)
                        {
                            if (clippx > GlobalFile.RasterAbstand / 2.0)
                                _currentField.Width = ((_currentField.Left + _currentField.Width) / GlobalFile.RasterAbstand + 1) * GlobalFile.RasterAbstand - _currentField.Left;
                            else
                                _currentField.Width = (_currentField.Left + _currentField.Width) / GlobalFile.RasterAbstand * GlobalFile.RasterAbstand - _currentField.Left;
                        }
                        // clippy is already a remainder, so this test is the same as clippy != 0.
                        if (clippy % GlobalFile.RasterAbstand != 0)
                        {
                            if (clippy > GlobalFile.RasterAbstand / 2.0)
                                _currentField.Height = ((_currentField.Top + _currentField.Height) / GlobalFile.RasterAbstand + 1) * GlobalFile.RasterAbstand - _currentField.Top;
                            else
                                _currentField.Height = (_currentField.Top + _currentField.Height) / GlobalFile.RasterAbstand * GlobalFile.RasterAbstand - _currentField.Top;
                        } }
				}
				else if (Operators.CompareString(name, "marker_MR", false) == 0)
				{
                    checked { int clippx = (_currentField.Left + _currentField.Width) % GlobalFile.RasterAbstand;
                        if (clippx != 0)
                        {
                            if (clippx > GlobalFile.RasterAbstand / 2.0)
                                _currentField.Width = ((_currentField.Left + _currentField.Width) / GlobalFile.RasterAbstand + 1) * GlobalFile.RasterAbstand - _currentField.Left;
                            else
                                _currentField.Width = (_currentField.Left + _currentField.Width) / GlobalFile.RasterAbstand * GlobalFile.RasterAbstand - _currentField.Left;
                        } }
				}
				else
				{
					// deltaY and deltaX save the far edge (Top+Height or Left+Width) before
					// AlignFieldToGrid moves the near edge, so the size can be adjusted to keep
					// the far edge in place.
					int deltaY;
					if (Operators.CompareString(name, "marker_TR", false) == 0)
					{
                        checked { deltaY = _currentField.Top + _currentField.Height;
                            int clippx = (_currentField.Left + _currentField.Width) % GlobalFile.RasterAbstand;
                            AlignFieldToGrid(_currentField, GridAlignMode.Vertical_Only);
                            _currentField.Height += deltaY - (_currentField.Top + _currentField.Height);
                            if (clippx != 0)
                            {
                                if (clippx > GlobalFile.RasterAbstand / 2.0)
                                    _currentField.Width = ((_currentField.Left + _currentField.Width) / GlobalFile.RasterAbstand + 1) * GlobalFile.RasterAbstand - _currentField.Left;
                                else
                                    _currentField.Width = (_currentField.Left + _currentField.Width) / GlobalFile.RasterAbstand * GlobalFile.RasterAbstand - _currentField.Left;
                            } }
					}
					else if (Operators.CompareString(name, "marker_BL", false) == 0)
					{
                        checked { int deltaX = _currentField.Left + _currentField.Width;
                            int clippy = (_currentField.Top + _currentField.Height) % GlobalFile.RasterAbstand;
                            AlignFieldToGrid(_currentField, GridAlignMode.Horizontal_Only);
                            _currentField.Width += deltaX - (_currentField.Left + _currentField.Width);
                            if (clippy % GlobalFile.RasterAbstand != 0)
                            {
                                if (clippy > GlobalFile.RasterAbstand / 2.0)
                                    _currentField.Height = ((_currentField.Top + _currentField.Height) / GlobalFile.RasterAbstand + 1) * GlobalFile.RasterAbstand - _currentField.Top;
                                else
                                    _currentField.Height = (_currentField.Top + _currentField.Height) / GlobalFile.RasterAbstand * GlobalFile.RasterAbstand - _currentField.Top;
                            } }
					}
					else if (Operators.CompareString(name, "marker_ML", false) == 0)
					{
                        // With factor 4, Left 42 and Width 30, the right edge is 72. Alignment
                        // moves Left to 40, giving a right edge of 70, so Width grows by 2 to 32
                        // and the right edge is back at 72.
                        checked { int deltaX = _currentField.Left + _currentField.Width;
                            AlignFieldToGrid(_currentField, GridAlignMode.Horizontal_Only);
                            _currentField.Width += deltaX - (_currentField.Left + _currentField.Width); }
					}
					else if (Operators.CompareString(name, "marker_TL", false) == 0)
					{
                        checked { int deltaX = _currentField.Left + _currentField.Width;
                            deltaY = _currentField.Top + _currentField.Height;
                            AlignFieldToGrid(_currentField, GridAlignMode.Horizontal_Vertical);
                            _currentField.Width += deltaX - (_currentField.Left + _currentField.Width);
                            _currentField.Height += deltaY - (_currentField.Top + _currentField.Height); }
					}
					else if (Operators.CompareString(name, "marker_BM", false) == 0)
					{
                        checked { int clippy = (_currentField.Top + _currentField.Height) % GlobalFile.RasterAbstand;
                            if (clippy % GlobalFile.RasterAbstand != 0)
                            {
                                if (clippy > GlobalFile.RasterAbstand / 2.0)
                                    _currentField.Height = ((_currentField.Top + _currentField.Height) / GlobalFile.RasterAbstand + 1) * GlobalFile.RasterAbstand - _currentField.Top;
                                else
                                    _currentField.Height = (_currentField.Top + _currentField.Height) / GlobalFile.RasterAbstand * GlobalFile.RasterAbstand - _currentField.Top;
                            } }
					}
					else if (Operators.CompareString(name, "marker_TM", false) == 0)
					{
                        checked { deltaY = _currentField.Top + _currentField.Height;
                            AlignFieldToGrid(_currentField, GridAlignMode.Vertical_Only);
                            _currentField.Height += deltaY - (_currentField.Top + _currentField.Height); }
					}
				}
				if (_currentField != null)
				{
					// The copy is queued for AcceptChanges only when its size differs from the
					// snapshot taken in Marker_MouseDown; position changes were already queued by
					// AlignFieldToGrid.
					if (_currentField.Width != _currentField.BackupSize.Width || _currentField.Height != _currentField.BackupSize.Height)
					{
						if (!_updateFields.Contains(_currentField))
						{
							_updateFields.Add(_currentField);
						}
					}
					_currentField.Refresh();
					// SetMarker runs again after all size corrections, because AlignFieldToGrid
					// placed the markers before the far edge was restored.
					SetMarker(_currentField);
					SetMarkerVisibility(true);
				}
			}
		}
		private void ZoomedImage_MouseDoubleClick(object sender, MouseEventArgs e)
		{
			// A left double-click on the background, outside any copy, asks the source picture to
			// open its image editing.
			if (e.Button == MouseButtons.Left && _pic != null)
			{
				_pic.editPicture();
			}
		}
		private void ZoomedImage_MouseDown(object sender, MouseEventArgs e)
		{
			// Any press on the background activates the source picture form.
			_pic.Activate();
		}
		/// <summary>
		/// Without modifiers, arrow keys move the selection one grid step. With exactly Shift, they
		/// move the left or top edge while the opposite edge stays; with exactly Control, they
		/// change width or height only. Any other modifier combination, such as Shift+Control,
		/// counts as no modifier because the test uses equality.
		/// </summary>
		public void MoveField(Keys key)
		{
			if (_currentField != null)
			{
				if (ModifierKeys == Keys.Shift)
				{
					switch (key)
					{
						// With factor 3, Shift+Left turns Left 30, Width 60 into Left 27, Width
						// 63, so the right edge stays at 90.
						case Keys.Left: {
                                Feld with_1 = _currentField;
                                checked { with_1.Left -= _zoomFactor; }
                                with_1 = _currentField;
                                checked { with_1.Width += _zoomFactor; }
                                break;
                            }

						case Keys.Up: {
                                Feld with_2 = _currentField;
                                checked { with_2.Top -= _zoomFactor; }
                                with_2 = _currentField;
                                checked { with_2.Height += _zoomFactor; }
                                break;
                            }

						case Keys.Right: {
                                Feld with_3 = _currentField;
                                checked { with_3.Left += _zoomFactor; }
                                with_3 = _currentField;
                                checked { with_3.Width -= _zoomFactor; }
                                break;
                            }

						case Keys.Down: {
                                Feld with_4 = _currentField;
                                checked { with_4.Top += _zoomFactor; }
                                with_4 = _currentField;
                                checked { with_4.Height -= _zoomFactor; }
                                break;
                            }
					}
					_currentField.Refresh();
				}
				else if (ModifierKeys == Keys.Control)
				{
					switch (key)
					{
						case Keys.Left: {
                                Feld with_5 = _currentField;
                                checked { with_5.Width -= _zoomFactor; }
                                break;
                            }

						case Keys.Up: {
                                Feld with_6 = _currentField;
                                checked { with_6.Height -= _zoomFactor; }
                                break;
                            }

						case Keys.Right: {
                                Feld with_7 = _currentField;
                                checked { with_7.Width += _zoomFactor; }
                                break;
                            }

						case Keys.Down: {
                                Feld with_8 = _currentField;
                                checked { with_8.Height += _zoomFactor; }
                                break;
                            }
					}
					_currentField.Refresh();
				}
				else
					switch (key)
                {
                    case Keys.Left: {
                            Feld with_10 = _currentField;
                            checked { with_10.Left -= _zoomFactor; }
                            break;
                        }

                    case Keys.Up: {
                            Feld with_11 = _currentField;
                            checked { with_11.Top -= _zoomFactor; }
                            break;
                        }

                    case Keys.Right: {
                            Feld with_12 = _currentField;
                            checked { with_12.Left += _zoomFactor; }
                            break;
                        }

                    case Keys.Down: {
                            Feld with_13 = _currentField;
                            checked { with_13.Top += _zoomFactor; }
                            break;
                        }
                    }
				// The markers follow the new geometry, and their visibility is not changed.
				SetMarker(_currentField);
			}
		}
		private void ZoomedImage_MouseEnter(object sender, EventArgs e)
		{
			//Important: .NET WinForm Property is "Cursor", VB6 "MousePointer"  ... different constants
			if (frmLanneTecPaint.HasInstance() != null) {
                // While a paint editor exists, the zoomed image shows that editor's cursor.
                this.Cursor = frmLanneTecPaint.HasInstance().getCursor;
			}
		}
		private void ZoomedImage_MouseMove(object sender, MouseEventArgs e)
		{
			try
			{
				Point pt = new Point(e.X, e.Y);
				// The point is snapped to a grid line plus 2 before dividing, so the status text
				// shows original picture pixels. With factor 4, e = (13,6) becomes (14,6) and then
				// 3/1.
				pt = NormalizeZoomPoint(pt);
                checked { pt.X /= _zoomFactor; }
                checked { pt.Y /= _zoomFactor; }
				// Writes the coordinates into the main form's status label as "x/y".
				GlobalFile.frmMain0.Label3.Text = pt.X + "/" + pt.Y;
				pt = default(Point);
			}
			catch (Exception e2)
			{
				// Errors here are only logged, with no message box, unlike SetImage.
				ProjectData.SetProjectError(e2);
				Exception ex = e2;
				GlobalFile.WriteToErrorLog(ex.ToString());
				ProjectData.ClearProjectError();
			}
		}
		//Navigates the mouse to the next passing grid intersect
		private Point NormalizeZoomPoint(Point pt)
		{
            // Rounds each coordinate to the nearest multiple of _zoomFactor, with an exact half
            // rounding down, then adds 2. With factor 4, X 13 (remainder 1) gives 12+2 = 14 and X
            // 15 (remainder 3) gives 16+2 = 18.
            checked
            {
                int x = pt.X % _zoomFactor;
                int y = pt.Y % _zoomFactor;
                Point ret;
                if (x == 0 & y == 0)
                {
                    // A point already on both grid lines is only offset by 2.
                    ret = new Point(pt.X + 2, pt.Y + 2);
                    return ret;
                }
                int ox, oy;
                if (x != 0)
                {
                    if (x > _zoomFactor / 2.0)
                    {
                        ox = pt.X + (_zoomFactor - x) + 2;
                    }
                    else
                    {
                        ox = pt.X - x + 2;
                    }
                }
                else
                {
                    ox = pt.X + 2;
                }
                if (y != 0)
                {
                    if (y > _zoomFactor / 2.0)
                    {
                        oy = pt.Y + (_zoomFactor - y) + 2;
                    }
                    else
                    {
                        oy = pt.Y - y + 2;
                    }
                }
                else
                {
                    oy = pt.Y + 2;
                }
                ret = new Point(ox, oy);
                return ret;
            }
		}
		private void ZoomedImage_PreviewKeyDown(object sender, PreviewKeyDownEventArgs e)
		{
			if (_currentField != null)
			{
				// Plain arrow keys move the selection one grid step with no modifier handling and
				// no marker update. Tab moves the selection to the next field number instead of
				// moving the focus.
				switch (e.KeyCode)
				{
					case Keys.Left: {
                            Feld with_9 = _currentField;
                            checked { with_9.Left -= _zoomFactor; }
                            break;
                        }

					case Keys.Right: {
                            Feld with_14 = _currentField;
                            checked { with_14.Left += _zoomFactor; }
                            break;
                        }

					case Keys.Down: {
                            Feld with_15 = _currentField;
                            checked { with_15.Top += _zoomFactor; }
                            break;
                        }

					case Keys.Up: {
                            Feld with_16 = _currentField;
                            checked { with_16.Top -= _zoomFactor; }
                            break;
                        }

					case Keys.Tab: {
						SelectNextFieldByNumber();
						break; 
                    }
				}
			}
		}
		//*************** Operations ***************
		//Setting a layer visible/invisible (-2 = group none, -1 = group all, 0 = picture, >0 = custom group
		public void SetLayer(int nr, bool visible)
		{
			// Values outside -2..15 fall through every case and change nothing.
			switch (nr)
			{
				// Every copy is hidden and disabled, and the selection and markers are cleared.
				case -2: // Hide all fields
					foreach (Control c in this.Controls)
					{
						if (c is Feld)
						{
							Feld f = (Feld)c;
							f.Visible = false;
							f.Enabled = false;
							f = null;
						}
						_currentField = null;
						SetMarkerVisibility(false);
					}
					break;
				// Shows and enables every copy without changing the selection.
				case -1: // Show all groups
					foreach (Control c in this.Controls)
					{
						if (c is Feld)
						{
							Feld f = (Feld)c;
							f.Visible = true;
							f.Enabled = true;
							f = null;
						}
					}
					break;
				// The raster is switched off before the background is redrawn and on again
				// afterwards, so it is drawn over the fresh image.
				case 0: // Show/Hide picture
					if (visible)
					{
						if (GlobalFile.RasterVisible)
						{
							_pic.setRaster(false);
						}
						SetImage();
						if (GlobalFile.RasterVisible)
						{
							_pic.setRaster(true);
						}
					}
					else
					{
						// Hiding the picture replaces the background with an AppWorkspace-coloured
						// bitmap of the same size, with dashed lines along the right and bottom
						// edges marking its extent.
						Image = new Bitmap(checked(this.Width), this.Height, PixelFormat.Format24bppRgb);
						Graphics g = Graphics.FromImage(Image);
						g.FillRectangle(new SolidBrush(Color.FromKnownColor(KnownColor.AppWorkspace)), 0, 0, checked(Image.Width), checked(Image.Height));
						Pen p = new Pen(Color.Black, 1f);
						p.DashStyle = System.Drawing.Drawing2D.DashStyle.Dash;
						g.DrawLine(p, checked(Image.Width - 1), 0, checked(Image.Width - 1), checked(Image.Height - 1));
						g.DrawLine(p, 0, checked(Image.Height - 1), checked(Image.Width - 1), checked(Image.Height - 1));
						this.Invalidate(false);
						g.Dispose();
						p.Dispose();
					}
					break;
				// For a numbered group, showing affects that group's copies and also layer 0
				// copies that are currently hidden. Hiding affects that group's copies and also
				// layer 0 copies when no other layer is visible according to
				// Layer.AnyOtherLayerVisible.
				case 1:
				case 2:
				case 3:
				case 4:
				case 5:
				case 6:
				case 7:
				case 8:
				case 9:
				case 10:
				case 11:
				case 12:
				case 13:
				case 14:
				case 15: // Show/Hide custom group
					foreach (Control c in this.Controls)
					{
						if (c is Feld)
						{
							Feld f = (Feld)c;
							if (visible)
							{
								if (f.Layer == nr || f.Layer == 0 && !f.Visible)
								{
									f.Visible = visible;
									f.Enabled = visible;
								}
							}
							else if (f.Layer == nr || f.Layer == 0 && !Layer.AnyOtherLayerVisible(nr))
							{
								f.Visible = visible;
								f.Enabled = visible;
							}
							f = null;
						}
					}
					// If the selected copy belongs to the group just switched, the selection and
					// markers are cleared, whether the group was shown or hidden.
					if (_currentField != null)
					{
						if (_currentField.Layer == nr)
						{
							_currentField = null;
							SetMarkerVisibility(false);
						}
					}
					break;
			}
		}

		/// <summary>
		/// Selects the field whose number follows the current one in _pic.UsedFieldNumberList and
		/// wraps from the last entry to the first. With list [3,7,12] and field 12 selected, the
		/// next is 3. If the current number is not in the list, or no copy carries the target
		/// number, the selection stays.
		/// </summary>
		public void SelectNextFieldByNumber()
		{
			if (_currentField != null && _pic.UsedFieldNumberList != null)
			{
				int fnr = _currentField.FeldNummer;
				int fnums = _pic.UsedFieldNumberList.IndexOf(fnr);
				if (fnums != -1)
				{
					Feld nf = null;
					if (fnums < checked(_pic.UsedFieldNumberList.Count - 1))
					{
						foreach (Control c in this.Controls)
						{
							if (c is Feld && ((Feld)c).FeldNummer == _pic.UsedFieldNumberList[checked(fnums + 1)])
							{
								nf = (Feld)c;
								break;
							}
						}
						if (nf != null)
						{
							_currentField = nf;
							_pic.ScrollControlIntoView(_currentField);
							SetMarkerVisibility(false);
							SetMarker(_currentField);
							SetMarkerVisibility(true);
						}
					}
					else
					{
						foreach (Control c in this.Controls)
						{
							if (c is Feld && ((Feld)c).FeldNummer == _pic.UsedFieldNumberList[0])
							{
								nf = (Feld)c;
								break;
							}
						}
						if (nf != null)
						{
							_currentField = nf;
							_pic.ScrollControlIntoView(_currentField);
							SetMarkerVisibility(false);
							SetMarker(_currentField);
							SetMarkerVisibility(true);
						}
					}

					nf = null;
				}
			}
		}
		/// <summary>
		/// Steps through this picture's fields in screen order. Left and Up go to the previous
		/// entry in the sorted field list, Right and Down to the next, and both wrap around within
		/// the picture's range. The sort changes the order of the shared
		/// GlobalFile.glbProject.fieldProperties list.
		/// </summary>
		public void SelectNextFieldByPosition(Keys key)
		{
			if (_currentField != null)
			{
				bool first = true;
				int First_Index = 0;
				int Last_Index = 0;
				switch (key)
				{
					case Keys.Left:
					case Keys.Right:
						if (_fieldssorted != FieldSortMode.Horizontal)
						{
							// The scan after this sort stops at the first larger BildNr, so it
							// relies on that comparer leaving entries in ascending BildNr order.
							GlobalFile.glbProject.fieldProperties.Sort(new cFieldPropertiesComparer());
							int idx;
							int low = 0;
							int high = checked(GlobalFile.glbProject.fieldProperties.Count - 1);
							for (idx = low; idx <= high; idx = checked(idx + 1))
							{
								if (GlobalFile.glbProject.fieldProperties[idx].BildNr == _pic.Nr)
								{
									if (first)
									{
										First_Index = idx;
										first = false;
									}
									Last_Index = idx;
								}
								else if (GlobalFile.glbProject.fieldProperties[idx].BildNr > _pic.Nr)
								{
									break;
								}
							}
							// Last_Index stays 0 when no entry for this picture was found, and it
							// is also 0 when the only match is at index 0; either way nothing is
							// sorted and no field is selected.
							if (Last_Index == 0)
							{
								return;
							}
							// Only this picture's slice is re-sorted by position, and
							// _fieldssorted caches that so repeated presses in the same direction
							// skip the sort until a move resets it.
							GlobalFile.glbProject.fieldProperties.Sort(First_Index, checked(Last_Index - First_Index + 1), new cFieldPositionComparerHorizontal());
							_fieldssorted = FieldSortMode.Horizontal;
						}
						break;
					case Keys.Up:
					case Keys.Down:
						if (_fieldssorted != FieldSortMode.Vertical)
						{
							GlobalFile.glbProject.fieldProperties.Sort(new cFieldPropertiesComparer());
							int idx;
							int low = 0;
							int high = checked(GlobalFile.glbProject.fieldProperties.Count - 1);
							for (idx = low; idx <= high; idx = checked(idx + 1))
							{
								if (GlobalFile.glbProject.fieldProperties[idx].BildNr == _pic.Nr)
								{
									if (first)
									{
										First_Index = idx;
										first = false;
									}
									Last_Index = idx;
								}
								else if (GlobalFile.glbProject.fieldProperties[idx].BildNr > _pic.Nr)
								{
									break;
								}
							}
							if (Last_Index == 0)
							{
								return;
							}
							GlobalFile.glbProject.fieldProperties.Sort(First_Index, checked(Last_Index - First_Index + 1), new cFieldPositionComparerVertikal());
							_fieldssorted = FieldSortMode.Vertical;
						}
						break;
				}
				int Index = -1;
				int idx2;
                int low2 = 0;
				int high2 = checked(GlobalFile.glbProject.fieldProperties.Count - 1);
				checked {
                    for (idx2 = low2; idx2 <= high2; idx2++)
                    {
                        // Finds the selected field's entry; reaching a larger BildNr or the end of
                        // the list without a match leaves the selection unchanged.
                        if ((GlobalFile.glbProject.fieldProperties[idx2].BildNr == _pic.Nr && GlobalFile.glbProject.fieldProperties[idx2].FeldNummer == _currentField.FeldNummer))
                        {
                            Index = idx2;
                            break;
                        }
                        if (GlobalFile.glbProject.fieldProperties[idx2].BildNr > _pic.Nr)
                        {
                            return;
                        }
                    }
                    if (Index == -1)
                    {
                        return;
                    }
                } 
				switch (key)
				{
					case Keys.Left:
					case Keys.Up:
						// Left and Up take the previous entry of this picture. At the start of the
						// slice, the loop below walks to the last entry, so with a slice at
						// indices 5..8 and the current field at 5, the selection moves to 8.
						if (Index > 0 && GlobalFile.glbProject.fieldProperties[Index - 1].BildNr == _pic.Nr)
						{
							SetFieldByNumber(GlobalFile.glbProject.fieldProperties[Index - 1].FeldNummer);
						}
						else
						{
							while (Index < GlobalFile.glbProject.fieldProperties.Count - 1 && GlobalFile.glbProject.fieldProperties[Index + 1].BildNr == _pic.Nr)
							{
                                checked { Index += 1; }
                            }
							SetFieldByNumber(GlobalFile.glbProject.fieldProperties[Index].FeldNummer);
						}
						break;
					case Keys.Right:
					case Keys.Down:
						// Right and Down take the next entry of this picture; at the end of the
						// slice they walk back to its first entry.
						if (Index < GlobalFile.glbProject.fieldProperties.Count - 1 && GlobalFile.glbProject.fieldProperties[Index + 1].BildNr == _pic.Nr)
						{
							SetFieldByNumber(GlobalFile.glbProject.fieldProperties[Index + 1].FeldNummer);
						}
						else
						{
							while (Index > 0 && GlobalFile.glbProject.fieldProperties[Index - 1].BildNr == _pic.Nr)
							{
                                checked { Index -= 1; }
                            }
							SetFieldByNumber(GlobalFile.glbProject.fieldProperties[Index].FeldNummer);
						}
						break;
				}
			}
		}
		/// <summary>
		/// Selects the first copy carrying the given number, scrolls the picture to it and redraws
		/// the markers around it; if no copy matches, the selection stays as it was.
		/// </summary>
		private void SetFieldByNumber(int nr)
		{
			foreach (Control c in this.Controls)
			{
				if (c is Feld && ((Feld)c).FeldNummer == nr)
				{
					_currentField = (Feld)c;
					_pic.ScrollControlIntoView(_currentField);
					SetMarkerVisibility(false);
					SetMarker(_currentField);
					SetMarkerVisibility(true);
					break;
				}
			}
		}
	}
}
