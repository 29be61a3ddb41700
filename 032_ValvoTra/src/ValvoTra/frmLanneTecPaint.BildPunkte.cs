/*
 * Partial class of a docked paint form that edits the image of a FrmBild window in place. While
 * painting, it hides and later restores the property, toolbox and FeldExplorer windows and
 * disables their main-menu items, and it can switch the grid on or off in every open FrmBild.
 * SetImage attaches to a picture: it takes a backup copy, opens a Graphics on the image and
 * replaces the picture's own mouse handlers with the Draw_ handlers. ReleaseCurrentImage closes
 * any pending modes, saves changed pixels to the project's tmpImg folder and puts the picture back
 * as it was. The point helpers snap coordinates to zoom cells, and the single-point pen and rubber
 * draw into both the zoomed view and the underlying image, so they need SetImage to have run
 * first.
 */
using System;
using System.Drawing;
using System.Drawing.Imaging;
using System.IO;
using System.Windows.Forms;
using Microsoft.VisualBasic;

namespace ValvoTra
{
    public partial class frmLanneTecPaint : WeifenLuo.WinFormsUI.Docking.DockContent
    {
        /// <summary>
        /// At zoom factor 1 this saves each existing tool window's dock state before hiding it. A
        /// saved Unknown is replaced with DockRight (properties, toolbox) or DockLeft
        /// (FeldExplorer), so UnlockFieldProperties always restores a docked position. At any other
        /// zoom the windows are not touched and the three states are copied from _zoomedImg. The
        /// menu items are disabled in both cases. Call this before UnlockFieldProperties, because
        /// that method only writes back these three fields.
        /// </summary>
        private void LockFieldProperties()
        {
            if (_zoomfactor == 1)
            {
                if (GlobalFile.frmProperties0 != null)
                {
                    // The state is read before the window is hidden; reading it afterwards would
                    // store Hidden and the restore would leave the window invisible.
                    _PropertyDockState = GlobalFile.frmProperties0.DockState;
                    GlobalFile.frmProperties0.DockState = WeifenLuo.WinFormsUI.Docking.DockState.Hidden;
                    if (_PropertyDockState == WeifenLuo.WinFormsUI.Docking.DockState.Unknown)
                    {
                        _PropertyDockState = WeifenLuo.WinFormsUI.Docking.DockState.DockRight;
                    }
                }
                if (GlobalFile.frmToolbox0 != null)
                {
                    _ToolBoxDockState = GlobalFile.frmToolbox0.DockState;
                    GlobalFile.frmToolbox0.DockState = WeifenLuo.WinFormsUI.Docking.DockState.Hidden;
                    if (_ToolBoxDockState == WeifenLuo.WinFormsUI.Docking.DockState.Unknown)
                    {
                        _ToolBoxDockState = WeifenLuo.WinFormsUI.Docking.DockState.DockRight;
                    }
                }
                if (GlobalFile.frmFeldExplorer0 != null)
                {
                    _FieldExplorerDockState = GlobalFile.frmFeldExplorer0.DockState;
                    GlobalFile.frmFeldExplorer0.DockState = WeifenLuo.WinFormsUI.Docking.DockState.Hidden;
                    if (_FieldExplorerDockState == WeifenLuo.WinFormsUI.Docking.DockState.Unknown)
                    {
                        _FieldExplorerDockState = WeifenLuo.WinFormsUI.Docking.DockState.DockLeft;
                    }
                }
            }
            else
            {
                // When zoomed and _zoomedImg is null, the three saved states keep whatever values
                // they already held.
                if (_zoomedImg != null)
                {
                    _PropertyDockState = _zoomedImg.PropertyDockState;
                    _ToolBoxDockState = _zoomedImg.ToolboxDockState;
                    _FieldExplorerDockState = _zoomedImg.FieldExplorerDockState;
                }
            }
            // These menu items are disabled whichever branch ran above, so no field editing,
            // copying, pasting or image editing can start while painting.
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

            // The check marks are cleared here to match the hidden windows; UnlockFieldProperties
            // only ever sets them back to true.
            GlobalFile.frmMain0.AppearanceFieldPropertiesToolStripMenuItem.Checked = false;
            GlobalFile.frmMain0.AppearanceFieldBarToolStripMenuItem.Checked = false;
            GlobalFile.frmMain0.AppearanceToolboxToolStripMenuItem.Checked = false;
        }

        /// <summary>
        /// Writes the dock states saved by LockFieldProperties back to each window that exists and
        /// re-enables every item that method disabled. Check marks are then set only for windows
        /// whose restored state is not Hidden. They are never cleared here, so an item stays
        /// unchecked when its window comes back hidden.
        /// </summary>
        private void UnlockFieldProperties()
        {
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

            // The properties window's state is tested twice, once for
            // FieldPropertiesToolStripMenuItem and once for
            // AppearanceFieldPropertiesToolStripMenuItem, so both items follow the same window.
            if (GlobalFile.frmProperties0 != null && GlobalFile.frmProperties0.DockState != WeifenLuo.WinFormsUI.Docking.DockState.Hidden)
            {
                GlobalFile.frmMain0.FieldPropertiesToolStripMenuItem.Checked = true;
            }
            if (GlobalFile.frmProperties0 != null && GlobalFile.frmProperties0.DockState != WeifenLuo.WinFormsUI.Docking.DockState.Hidden)
            {
                GlobalFile.frmMain0.AppearanceFieldPropertiesToolStripMenuItem.Checked = true;
            }
            if (GlobalFile.frmFeldExplorer0 != null && GlobalFile.frmFeldExplorer0.DockState != WeifenLuo.WinFormsUI.Docking.DockState.Hidden)
            {
                GlobalFile.frmMain0.AppearanceFieldBarToolStripMenuItem.Checked = true;
            }
            if (GlobalFile.frmToolbox0 != null && GlobalFile.frmToolbox0.DockState != WeifenLuo.WinFormsUI.Docking.DockState.Hidden)
            {
                GlobalFile.frmMain0.AppearanceToolboxToolStripMenuItem.Checked = true;
            }
        }

        /// <summary>
        /// Sets the global RasterVisible flag, calls setRaster(true) on every docked content that
        /// is a FrmBild, then enables the Appearance_Raster menu and all of its drop-down items.
        /// DeactivateGrid is the exact mirror of this.
        /// </summary>
        private void ReactivateGrid()
        {
            GlobalFile.RasterVisible = true;
            foreach (WeifenLuo.WinFormsUI.Docking.IDockContent frm in GlobalFile.frmMain0.dockPanel.Contents)
            {
                {
                    // Each dock content is cast directly to Form, so every entry in
                    // dockPanel.Contents must derive from Form or the cast throws
                    // InvalidCastException.
                    var withBlock = (Form)frm;
                    if (withBlock is FrmBild)
                    {
                        ((FrmBild)frm).setRaster(true);
                    }
                }
            }
            GlobalFile.frmMain0.Appearance_Raster.Enabled = true;
            foreach (ToolStripItem tsi in GlobalFile.frmMain0.Appearance_Raster.DropDownItems)
            {
                tsi.Enabled = true;
            }
        }

        /// <summary>
        /// Mirror of ReactivateGrid: clears RasterVisible, calls setRaster(false) on each FrmBild,
        /// and disables Appearance_Raster together with each of its drop-down items.
        /// </summary>
        private void DeactivateGrid()
        {
            GlobalFile.RasterVisible = false;
            foreach (WeifenLuo.WinFormsUI.Docking.IDockContent frm in GlobalFile.frmMain0.dockPanel.Contents)
            {
                {
                    var withBlock = (Form)frm;
                    if (withBlock is FrmBild)
                    {
                        ((FrmBild)frm).setRaster(false);
                    }
                }
            }
            GlobalFile.frmMain0.Appearance_Raster.Enabled = false;
            foreach (ToolStripItem tsi in GlobalFile.frmMain0.Appearance_Raster.DropDownItems)
            {
                tsi.Enabled = false;
            }
        }

        /// <summary>
        /// Read-only accessors for state held by this form. None has a setter, so only code inside
        /// this class changes _cursor, _Selection, _vtb and _selectedTool.
        /// </summary>
        public System.Windows.Forms.Cursor getCursor
        {
            get { return _cursor; }
        }

        public PictureBox Selection
        {
            get { return _Selection; }
        }

        public LanneTecPaint.LanneTecTextBox LanneTecTextBox
        {
            get { return _vtb; }
        }

        public LanneTecPaint.PaintItem CurrentTool
        {
            get { return _selectedTool; }
        }

        /// <summary>
        /// Returns the static _instance as it stands; this method creates nothing.
        /// </summary>
        public static frmLanneTecPaint HasInstance()
        {
            return _instance;
        }

        /// <summary>
        /// Writes the attached picture's current image into the project's tmpImg folder as both a
        /// .bmp and a .png. The base name comes from _pic.Nr. A number from 1 to 999 is padded to
        /// three digits (7 gives BILD_007), 1000 and above is used as is (1234 gives BILD_1234),
        /// and zero or negative numbers are negated and padded (-5 gives Cntr_005, 0 gives
        /// Cntr_000). Nothing happens when there is no picture or image. On any exception the text
        /// is shown in a message box and _changeFlag stays set.
        /// </summary>
        public void SaveChanges()
        {
            try
            {
                if (_pic != null && _pic.MyPicture.Image != null)
                {
                    // The tmpImg folder is created on demand, so the first save in a project works
                    // without any setup.
                    if (!Directory.Exists(Path.Combine(GlobalFile.glbProject.Path, "tmpImg")))
                    {
                        Directory.CreateDirectory(Path.Combine(GlobalFile.glbProject.Path, "tmpImg"));
                    }
                    if (_pic.Nr > 0)
                    {
                        if (_pic.Nr < 1000)
                        {
                            _pic.Tag = Path.Combine(GlobalFile.glbProject.Path, "tmpImg", "BILD_" + Strings.Format(_pic.Nr, "000"));
                        }
                        else
                        {
                            _pic.Tag = Path.Combine(GlobalFile.glbProject.Path, "tmpImg", "BILD_" + _pic.Nr);
                        }
                    }
                    else
                    {
                        _pic.Tag = Path.Combine(GlobalFile.glbProject.Path, "tmpImg", "Cntr_" + Strings.Format(_pic.Nr * -1, "000"));
                    }

                    // A separate Bitmap is built from the displayed image and written twice
                    // through reflection, calling Save(string, ImageFormat) by name. It is
                    // disposed only after both writes.
                    Bitmap bm = new Bitmap(_pic.MyPicture.Image);
                    bm.GetType().InvokeMember("Save", System.Reflection.BindingFlags.InvokeMethod, null, bm, new object[] { _pic.Tag + ".bmp", ImageFormat.Bmp });

                    bm.GetType().InvokeMember("Save", System.Reflection.BindingFlags.InvokeMethod, null, bm, new object[] { _pic.Tag + ".png", ImageFormat.Png });
                    bm.Dispose();

                    // _changeFlag is cleared only after both files have been written; if either
                    // write throws, the flag stays set.
                    _changeFlag = false;
                    // Tag ends up as the full .png path. A later call rebuilds Tag from Nr before
                    // appending, so the suffix never stacks up.
                    _pic.Tag = _pic.Tag + ".png";
                }
            }
            catch (Exception ex)
            {
                Interaction.MsgBox(ex.ToString());
            }
        }

        /// <summary>
        /// Does nothing when the same FrmBild is passed again. Otherwise it releases the current
        /// picture first, which saves that picture's unsaved edits, and then attaches the new one.
        /// </summary>
        public void SetImage(ref FrmBild pic)
        {
            if (pic == _pic)
            {
                return;
            }
            if (_pic != null)
            {
                ReleaseCurrentImage();
            }
            _pic = pic;
            _pic.isPainting = true;
            _pic.HideFieldMarkings();

            // CheckPictureFormat runs before the backup copy and the Graphics are created, so both
            // are built from the image as it stands after that call.
            CheckPictureFormat();
            _BackupImage = new Bitmap(_pic.MyPicture.Image);

            // _imgGraphics draws directly into the picture's image object. Every wide pen or
            // rubber stroke below goes through it, so it must refer to the current _pic.
            _imgGraphics = Graphics.FromImage(_pic.MyPicture.Image);

            // The picture's own image handlers are removed before the Draw_ handlers are added.
            // While painting, mouse input therefore reaches only the paint tools.
            // ReleaseCurrentImage reverses both steps.
            _pic.RemoveImageHandlers();
            _pic.MyPicture.MouseMove += Draw_MouseMove;
            _pic.MyPicture.MouseUp += Draw_MouseUp;
            _pic.MyPicture.MouseDown += Draw_MouseDown;
        }

        /// <summary>
        /// Empties both undo and redo stacks, resets the counter, deletes the PaintUndoRedo folder
        /// under the project path along with everything in it, and disables both toolbar buttons.
        /// This method builds the path from GlobalFile.glbProject.Path, while ReleaseCurrentImage
        /// builds it from _prjPath.
        /// </summary>
        public void ClearUndoRedoHistory()
        {
            _UndoStack.Clear();
            _RedoStack.Clear();
            _undoCount = 0;
            string undotmp = Path.Combine(GlobalFile.glbProject.Path, "PaintUndoRedo");
            if (Directory.Exists(undotmp))
            {
                Directory.Delete(undotmp, true);
            }
            undotmp = null;
            tlbUndo.Enabled = false;
            tlbRedo.Enabled = false;
        }

        /// <summary>
        /// Detaches from the current picture in a fixed order. First it drops the undo history and
        /// finishes any open selection, polygon or text edit, then it returns to zoom 1. Only after
        /// that does it save, if anything changed, so pending edits are written at normal scale.
        /// Afterwards it restores the picture's handlers, cursor, markings and painting flag, and
        /// deletes the undo folder. Any exception is only written to the error log, and the steps
        /// after the failing one do not run.
        /// </summary>
        private void ReleaseCurrentImage()
        {
            try
            {
                _UndoStack.Clear();
                _RedoStack.Clear();
                _undoCount = 0;

                if (_Selection != null)
                {
                    EndSelectionMode(true);
                }
                if (_selectedTool == LanneTecPaint.PaintItem.Polygon)
                {
                    finishPolygon();
                }
                if (_vtb != null)
                {
                    EndTextMode(true);
                }
                // The -1 arguments are passed through to SetZoom unchanged.
                if (_zoomfactor > 1)
                {
                    SetZoom(1, -1, -1);
                }
                // After a save the project-wide change flag is also set, so the project itself is
                // recorded as modified.
                if (_changeFlag)
                {
                    SaveChanges();
                    GlobalFile.SetChangeFlag(true);
                }
                // Cleared even when no save happened, so a later release does not save again.
                _changeFlag = false;
                _pic.MyPicture.MouseDown -= Draw_MouseDown;
                _pic.MyPicture.MouseMove -= Draw_MouseMove;
                _pic.MyPicture.MouseUp -= Draw_MouseUp;
                _pic.Cursor = Cursors.Default;
                _pic.ShowFieldMarkings();

                _pic.AddImageHandlers();
                _pic.isPainting = false;
                string undotmp = Path.Combine(_prjPath, "PaintUndoRedo");
                if (Directory.Exists(undotmp))
                {
                    Directory.Delete(undotmp, true);
                }
                undotmp = null;
                tlbUndo.Enabled = false;
                tlbRedo.Enabled = false;
            }
            catch (Exception ex)
            {
                GlobalFile.WriteToErrorLog(ex.ToString());
            }
        }

        /// <summary>
        /// Snaps each coordinate to a multiple of _zoomfactor. A remainder above half the factor
        /// rounds up; anything else rounds down. For example, with zoom 4, x 7 (remainder 3)
        /// becomes 8 and x 6 (remainder 2, not above 2) becomes 4. At zoom 1 every remainder is 0,
        /// so the point is returned unchanged. A zero factor makes % throw DivideByZeroException.
        /// For negative values C# gives a negative remainder, so they move toward zero: -3 at zoom
        /// 4 becomes 0.
        /// </summary>
        private System.Drawing.Point NormalizePoint(System.Drawing.Point pt)
        {
            int remX;
            int remY;

            remX = pt.X % _zoomfactor;
            remY = pt.Y % _zoomfactor;
            if (remX == 0 & remY == 0)
            {
                return pt;
            }
            int resX;
            int resY;
            if (remX != 0)
            {
                // _zoomfactor / 2 is integer division, so with zoom 5 the threshold is 2 and a
                // remainder of 3 or 4 rounds up.
                if ((remX > _zoomfactor / 2))
                {
                    resX = pt.X + (_zoomfactor - remX);
                }
                else
                {
                    resX = pt.X - remX;
                }
            }
            else
            {
                resX = pt.X;
            }
            if (remY != 0)
            {
                if ((remY > _zoomfactor / 2))
                {
                    resY = pt.Y + (_zoomfactor - remY);
                }
                else
                {
                    resY = pt.Y - remY;
                }
            }
            else
            {
                resY = pt.Y;
            }

            return new Point(resX, resY);
        }

        /// <summary>
        /// Performs the same snapping as NormalizePoint, then adds 2 to both coordinates in every
        /// case, including points already on a multiple. For example, with zoom 4, (7, 6) snaps to
        /// (8, 4) and is returned as (10, 6).
        /// </summary>
        private System.Drawing.Point NormalizeZoomPoint(System.Drawing.Point pt)
        {
            int remX;
            int remY;
            remX = pt.X % _zoomfactor;
            remY = pt.Y % _zoomfactor;
            if (remX == 0 & remY == 0)
            {
                return new Point(pt.X + 2, pt.Y + 2);
            }
            int resX;
            int resY;
            if (remX != 0)
            {
                if ((remX > _zoomfactor / 2))
                {
                    resX = pt.X + (_zoomfactor - remX) + 2;
                }
                else
                {
                    resX = pt.X - remX + 2;
                }
            }
            else
            {
                resX = pt.X + 2;
            }
            if (remY != 0)
            {
                if ((remY > _zoomfactor / 2))
                {
                    resY = pt.Y + (_zoomfactor - remY) + 2;
                }
                else
                {
                    resY = pt.Y - remY + 2;
                }
            }
            else
            {
                resY = pt.Y + 2;
            }

            return new Point(resX, resY);
        }

        /// <summary>
        /// Treats a remainder of exactly half the factor as already aligned and leaves that
        /// coordinate alone; every other remainder snaps to a multiple as in NormalizePoint. For
        /// example, with zoom 4, x 6 stays 6, x 7 becomes 8 and x 5 becomes 4. At zoom 1 half is 0,
        /// so every point is returned unchanged. The early return needs both coordinates to be at
        /// half.
        /// </summary>
        private System.Drawing.Point NormalizePoint_neu(System.Drawing.Point pt)
        {
            int remX;
            int remY;

            remX = pt.X % _zoomfactor;
            remY = pt.Y % _zoomfactor;
            if (remX == _zoomfactor / 2 & remY == _zoomfactor / 2)
            {
                return pt;
            }
            int resX;
            int resY;
            if (remX != _zoomfactor / 2)
            {
                if ((remX > _zoomfactor / 2))
                {
                    resX = pt.X + (_zoomfactor - remX);
                }
                else
                {
                    resX = pt.X - remX;
                }
            }
            else
            {
                resX = pt.X;
            }
            if (remY != _zoomfactor / 2)
            {
                if ((remY > _zoomfactor / 2))
                {
                    resY = pt.Y + (_zoomfactor - remY);
                }
                else
                {
                    resY = pt.Y - remY;
                }
            }
            else
            {
                resY = pt.Y;
            }

            return new Point(resX, resY);
        }

        /// <summary>
        /// The left button paints with the primary color and the right with the secondary; any
        /// other button returns without drawing or marking a change. When _zoomedGraphics exists, x
        /// and y are zoomed-view coordinates and the image pixel is x / _zoomfactor; otherwise they
        /// are image coordinates. Widths above 1 draw a filled circle; width 1 sets a single pixel.
        /// </summary>
        private void SetSinglePointPen(System.Windows.Forms.MouseButtons btn, int x, int y)
        {
            Color c;
            switch (btn)
            {
                case MouseButtons.Left:
                    c = lblPrimaryColor.BackColor;
                    break;
                case MouseButtons.Right:
                    c = lblSecondaryColor.BackColor;
                    break;
                default:
                    return;
            }
            if (nudLineWidth.Value > 1)
            {
                if ((_zoomedGraphics != null))
                {
                    // The view circle is width × zoom across, centered on the point. For example,
                    // with zoom 4, width 3 and x 40, its left edge is 40 - 12/2 = 34 and it is 12
                    // wide. The image circle is then drawn at 40/4 - 3/2 = 10 - 1 = 9 with width
                    // 3, using integer halves.
                    _zoomedGraphics.FillEllipse(new SolidBrush(c), (float)(x - Convert.ToInt64((nudLineWidth.Value * _zoomfactor)) / 2), (float)(y - Convert.ToInt64((nudLineWidth.Value * _zoomfactor)) / 2), Convert.ToSingle(nudLineWidth.Value * _zoomfactor), Convert.ToSingle(nudLineWidth.Value * _zoomfactor));
                    if ((_zoomedImg != null))
                    {
                        _zoomedImg.Invalidate(new Rectangle((int)(x - Convert.ToInt64(nudLineWidth.Value * _zoomfactor) / 2), (int)(y - Convert.ToInt64(nudLineWidth.Value * _zoomfactor) / 2), Convert.ToInt32(nudLineWidth.Value * _zoomfactor), Convert.ToInt32(nudLineWidth.Value * _zoomfactor)), false);
                    }
                    _imgGraphics.FillEllipse(new SolidBrush(c), (float)(x / _zoomfactor - Convert.ToInt64(nudLineWidth.Value) / 2), (float)(y / _zoomfactor - Convert.ToInt64(nudLineWidth.Value) / 2), Convert.ToSingle(nudLineWidth.Value), Convert.ToSingle(nudLineWidth.Value));
                }
                else
                {
                    // Unzoomed, the circle goes straight into the image. The repainted rectangle
                    // starts at the circle's top-left corner and is twice the width on each side.
                    _imgGraphics.FillEllipse(new SolidBrush(c), (float)(x - Convert.ToInt64(nudLineWidth.Value) / 2), (float)(y - Convert.ToInt64(nudLineWidth.Value) / 2), Convert.ToSingle(nudLineWidth.Value), Convert.ToSingle(nudLineWidth.Value));
                    _pic.MyPicture.Invalidate(new Rectangle((int)(x - Convert.ToInt64(nudLineWidth.Value) / 2), (int)(y - Convert.ToInt64(nudLineWidth.Value) / 2), Convert.ToInt32(nudLineWidth.Value * 2), Convert.ToInt32(nudLineWidth.Value * 2)), false);
                }
            }
            else
            {
                if ((_zoomedGraphics != null))
                {
                    _zoomedGraphics.FillEllipse(new SolidBrush(c), x - _zoomfactor / 2, y - _zoomfactor / 2, _zoomfactor, _zoomfactor);
                    if ((_zoomedImg != null))
                    {
                        _zoomedImg.Invalidate(new Rectangle(x - _zoomfactor / 2, y - _zoomfactor / 2, _zoomfactor, _zoomfactor), false);
                    }
                    // SetPixel is called by name through reflection on the image's runtime type,
                    // so the image must expose a public SetPixel(int, int, Color), as Bitmap does.
                    // The point must lie inside the bitmap.
                    _pic.MyPicture.Image.GetType().GetMethod("SetPixel").Invoke(_pic.MyPicture.Image, new object[] { x / _zoomfactor, y / _zoomfactor, c });
                }
                else
                {
                    _pic.MyPicture.Image.GetType().GetMethod("SetPixel").Invoke(_pic.MyPicture.Image, new object[] { x, y, c });
                    // Only a 4×4 area around the pixel is repainted, not the whole picture.
                    _pic.MyPicture.Invalidate(new Rectangle(x - 2, y - 2, 4, 4), false);
                }
            }
            _changeFlag = true;
            GlobalFile.SetChangeFlag(true);
        }

        /// <summary>
        /// The left button erases: it paints a square, not a circle, in the secondary color, using
        /// the same sizing, scaling and invalidation rules as the pen. The right button replaces
        /// colors instead: within the same square, only pixels that currently equal the primary
        /// color become the secondary color. Other buttons do nothing and leave the change flags
        /// untouched.
        /// </summary>
        private void SetSinglePointRubber(System.Windows.Forms.MouseButtons btn, int x, int y)
        {
            switch (btn)
            {
                case  MouseButtons.Left:
                {
                    if (nudLineWidth.Value > 1)
                    {
                        if ((_zoomedGraphics != null))
                        {
                            _zoomedGraphics.FillRectangle(new SolidBrush(lblSecondaryColor.BackColor), (float)(x - Convert.ToInt64((nudLineWidth.Value * _zoomfactor)) / 2), (float)(y - Convert.ToInt64((nudLineWidth.Value * _zoomfactor)) / 2), Convert.ToSingle(nudLineWidth.Value * _zoomfactor), Convert.ToSingle(nudLineWidth.Value * _zoomfactor));
                            if ((_zoomedImg != null))
                            {
                                _zoomedImg.Invalidate(new Rectangle((int)(x - Convert.ToInt64(nudLineWidth.Value * _zoomfactor) / 2), (int)(y - Convert.ToInt64(nudLineWidth.Value * _zoomfactor) / 2), Convert.ToInt32(nudLineWidth.Value * _zoomfactor), Convert.ToInt32(nudLineWidth.Value * _zoomfactor)), false);
                            }
                            _imgGraphics.FillRectangle(new SolidBrush(lblSecondaryColor.BackColor), (float)(x / _zoomfactor - Convert.ToInt64(nudLineWidth.Value) / 2), (float)(y / _zoomfactor - Convert.ToInt64(nudLineWidth.Value) / 2), Convert.ToSingle(nudLineWidth.Value), Convert.ToSingle(nudLineWidth.Value));
                        }
                        else
                        {
                            _imgGraphics.FillRectangle(new SolidBrush(lblSecondaryColor.BackColor), (float)(x - Convert.ToInt64(nudLineWidth.Value) / 2), (float)(y - Convert.ToInt64(nudLineWidth.Value) / 2), Convert.ToSingle(nudLineWidth.Value), Convert.ToSingle(nudLineWidth.Value));
                            // This repaint covers four times the width on each side, measured from
                            // the square's top-left corner.
                            _pic.MyPicture.Invalidate(new Rectangle((int)(x - Convert.ToInt64(nudLineWidth.Value) / 2), (int)(y - Convert.ToInt64(nudLineWidth.Value) / 2), Convert.ToInt32(nudLineWidth.Value * 4), Convert.ToInt32(nudLineWidth.Value * 4)), false);
                        }
                    }
                    else
                    {
                        if ((_zoomedGraphics != null))
                        {
                            _zoomedGraphics.FillRectangle(new SolidBrush(lblSecondaryColor.BackColor), x - _zoomfactor / 2, y - _zoomfactor / 2, _zoomfactor, _zoomfactor);
                            if ((_zoomedImg != null))
                            {
                                _zoomedImg.Invalidate(new Rectangle(x - _zoomfactor / 2, y - _zoomfactor / 2, _zoomfactor, _zoomfactor), false);
                            }
                            _pic.MyPicture.Image.GetType().GetMethod("SetPixel").Invoke(_pic.MyPicture.Image, new object[] { x / _zoomfactor, y / _zoomfactor, lblSecondaryColor.BackColor });
                        }
                        else
                        {
                            _pic.MyPicture.Image.GetType().GetMethod("SetPixel").Invoke(_pic.MyPicture.Image, new object[] { x, y, lblSecondaryColor.BackColor });
                            _pic.MyPicture.Invalidate(new Rectangle(x - 2, y - 2, 4, 4), false);
                        }
                    }
                    _changeFlag = true;
                    GlobalFile.SetChangeFlag(true);
                    break;
                }
                case  MouseButtons.Right:
                {
                    // Zoomed with width above 1, the loops visit every pixel of the view square,
                    // width × zoom on each side and offset so that it is centered on x and y.
                    // Every view pixel is bounds-checked before GetPixel. The image is updated
                    // only for offsets where both i and d are no larger than the width, by
                    // dividing that view point by the zoom. For example, with zoom 4, width 3 and
                    // x 40, the view pixels run from 35 to 46, while image updates use only view x
                    // 35 to 37, which is image x 8 or 9.
                    if (nudLineWidth.Value > 1)
                    {
                        int i;
                        int j;
                        if ((_zoomedGraphics != null))
                        {
                            j = Convert.ToInt32(nudLineWidth.Value * _zoomfactor);
                            for (i = 1; i <= j; i++)
                            {
                                int k;
                                int d;
                                k = Convert.ToInt32(nudLineWidth.Value * _zoomfactor);
                                for (d = 1; d <= k; d++)
                                {
                                    int xpoint;
                                    int ypoint;
                                    xpoint = Convert.ToInt32(x - Convert.ToInt64(nudLineWidth.Value * _zoomfactor) / 2 + i);
                                    ypoint = Convert.ToInt32(y - Convert.ToInt64(nudLineWidth.Value * _zoomfactor) / 2 + d);
                                    if ((xpoint >= 0 & ypoint >= 0 & xpoint < _zoomedImg.Image.Width & ypoint < _zoomedImg.Image.Height))
                                    {
                                        if ((((Bitmap)_zoomedImg.Image).GetPixel(xpoint, ypoint) == lblPrimaryColor.BackColor))
                                        {
                                            ((Bitmap)_zoomedImg.Image).SetPixel(xpoint, ypoint, lblSecondaryColor.BackColor);
                                        }
                                    }
                                    // Integer division maps the view point back to the image pixel
                                    // that holds it, and the result is bounds-checked against the
                                    // unzoomed image.
                                    if ((i <= nudLineWidth.Value & d <= nudLineWidth.Value))
                                    {
                                        xpoint = Convert.ToInt32(xpoint / _zoomfactor);
                                        ypoint = Convert.ToInt32(ypoint / _zoomfactor);
                                        if ((xpoint >= 0 & ypoint >= 0 & xpoint < _pic.MyPicture.Image.Width & ypoint < _pic.MyPicture.Image.Height))
                                        {
                                            if ((((Bitmap)_pic.MyPicture.Image).GetPixel(xpoint, ypoint) == lblPrimaryColor.BackColor))
                                            {
                                                ((Bitmap)_pic.MyPicture.Image).SetPixel(xpoint, ypoint, lblSecondaryColor.BackColor);
                                            }
                                        }
                                    }
                                }
                            }
                            // After this replacement the whole zoomed view is repainted, not only
                            // the square.
                            _zoomedImg.Invalidate(false);
                        }
                        else
                        {
                            // Unzoomed, the same replacement runs over a width × width square of
                            // image pixels centered on x and y. Each pixel is bounds-checked, so a
                            // square partly outside the image is clipped instead of throwing.
                            j = Convert.ToInt32(nudLineWidth.Value);
                            for (i = 1; i <= j; i++)
                            {
                                int k;
                                int d;
                                k = Convert.ToInt32(nudLineWidth.Value);
                                for (d = 1; d <= k; d++)
                                {
                                    int xpoint;
                                    int ypoint;
                                    xpoint = Convert.ToInt32(x - Convert.ToInt64(nudLineWidth.Value) / 2 + i);
                                    ypoint = Convert.ToInt32(y - Convert.ToInt64(nudLineWidth.Value) / 2 + d);
                                    if ((xpoint >= 0 & ypoint >= 0 & xpoint < _pic.MyPicture.Image.Width & ypoint < _pic.MyPicture.Image.Height))
                                    {
                                        if ((((Bitmap)_pic.MyPicture.Image).GetPixel(xpoint, ypoint) == lblPrimaryColor.BackColor))
                                        {
                                            ((Bitmap)_pic.MyPicture.Image).SetPixel(xpoint, ypoint, lblSecondaryColor.BackColor);
                                        }
                                    }
                                }
                            }
                            _pic.MyPicture.Invalidate(false);
                        }
                    }
                    else
                    {
                        // Zoomed with width 1, the loops cover a single zoom × zoom view cell. The
                        // image pixel is updated only when both loop counters equal the width;
                        // with width 1 that is the first offset. For example, with zoom 4 and x
                        // 40, the view x runs from 39 to 42, and the image is changed at 39 / 4 =
                        // 9.
                        int i;
                        int j;

                        if ((_zoomedGraphics != null))
                        {
                            for (i = 1; i <= _zoomfactor; i++)
                            {
                                for (j = 1; j <= _zoomfactor; j++)
                                {
                                    int xpoint;
                                    int ypoint;
                                    xpoint = x - _zoomfactor / 2 + i;
                                    ypoint = y - _zoomfactor / 2 + j;
                                    if ((xpoint >= 0 & ypoint >= 0 & xpoint < _zoomedImg.Image.Width & ypoint < _zoomedImg.Image.Height))
                                    {
                                        if ((((Bitmap)_zoomedImg.Image).GetPixel(xpoint, ypoint) == lblPrimaryColor.BackColor))
                                        {
                                            ((Bitmap)_zoomedImg.Image).SetPixel(xpoint, ypoint, lblSecondaryColor.BackColor);
                                        }
                                    }
                                    if ((i == nudLineWidth.Value & j == nudLineWidth.Value))
                                    {
                                        xpoint = Convert.ToInt32(xpoint / _zoomfactor);
                                        ypoint = Convert.ToInt32(ypoint / _zoomfactor);
                                        if ((xpoint >= 0 & ypoint >= 0 & xpoint < _pic.MyPicture.Image.Width & ypoint < _pic.MyPicture.Image.Height))
                                        {
                                            if ((((Bitmap)_pic.MyPicture.Image).GetPixel(xpoint, ypoint) == lblPrimaryColor.BackColor))
                                            {
                                                ((Bitmap)_pic.MyPicture.Image).SetPixel(xpoint, ypoint, lblSecondaryColor.BackColor);
                                            }
                                        }
                                    }
                                }
                            }
                            _zoomedImg.Invalidate(false);
                        }
                        else
                        {
                            // Unzoomed with width 1, only the pixel under the cursor is tested. It
                            // is repainted in a 2×2 area, and only when it actually changed.
                            if (((Bitmap)_pic.MyPicture.Image).GetPixel(x, y) == lblPrimaryColor.BackColor)
                            {
                                ((Bitmap)_pic.MyPicture.Image).SetPixel(x, y, lblSecondaryColor.BackColor);
                                _pic.MyPicture.Invalidate(new Rectangle(x - 1, y - 1, 2, 2), false);
                            }
                        }
                    }
                    // The change flags are set for every right-button call, even when no pixel
                    // matched the primary color.
                    _changeFlag = true;
                    GlobalFile.SetChangeFlag(true);
                    break;
                }
            }
        }
    }
}
