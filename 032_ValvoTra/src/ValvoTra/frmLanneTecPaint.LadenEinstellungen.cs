/*
 * Sets up and tears down the LanneTec drawing window, and stores its settings in VSettings.xml
 * under SysPath. On load, the window translates its captions and tooltips, fills the font and
 * texture combo boxes, and selects the pen tool with that tool's saved options. Shown and
 * FormClosing work as a pair: dock pane sizes are captured and restored, and field properties are
 * locked and then unlocked. On close, the current tool's options are written through
 * SavePaintingToolSettings, and the window's colours, layout, float position and dock state are
 * written through SaveSettings. Both writers load the existing XML, create only the nodes they
 * need and save the whole document back.
 */
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Drawing.Text;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using System.Xml;
using WeifenLuo.WinFormsUI.Docking;
using ValvoTra.My;
using ValvoTra.LanneTecPaint;

namespace ValvoTra
{
    /// <summary>
    /// Grafikeditor for LanneTec
    /// </summary>
    public partial class frmLanneTecPaint : DockContent
    {
        #region class events

        /// <summary>
        /// Runs the teardown steps in this order. The selected tool's options are written before
        /// the image and the locks are released, and the grid is turned back on only if it was
        /// active before. SaveSettings still reads DockState here, so it records the state the
        /// window had at closing.
        /// </summary>
        private void frmLanneTecPaint_FormClosing(object sender, FormClosingEventArgs e)
        {
            // Puts back the pane sizes that GetDockPaneSizes captured in the Shown handler.
            RestoreDockPaneSizes();
            // Einstellungen speichern
            SavePaintingToolSettings(_selectedTool);
            // Clears the _instance field as part of closing.
            _instance = null;
            ReleaseCurrentImage();
            // Only reactivates the grid when the _RasterWasActive flag is set, so a grid that was
            // off stays off.
            if (_RasterWasActive) ReactivateGrid();
            UnlockBackgrndLayer();
            UnlockFieldProperties();
            SaveSettings();
            // Activates _pic after closing when it is set.
            if (_pic != null)
                _pic.Activate();
        }

        /// <summary>
        /// Translates every caption, fills the lookup lists and makes the pen the starting tool.
        /// Texts are run through Language.GetString, which takes the designer text as its key.
        /// </summary>
        private void frmLanneTecPaint_Load(object sender, EventArgs e)
        {
            // Language
            TabText = GlobalFile.Language.GetString(this.Text);
            this.Icon = Icon.FromHandle(My.Resources.Resources._32x32_0007_Zeichnen_Modus_1.GetHicon());
            // Only direct child controls and their own children are translated. Controls nested
            // three or more levels deep keep their designer text.
            foreach (Control c in this.Controls)
            {
                c.Text = GlobalFile.Language.GetString(c.Text);
                foreach (Control cFrame in c.Controls)
                    cFrame.Text = GlobalFile.Language.GetString(cFrame.Text);
            }
            // Submenu entries are translated one level down, and only for ToolStripMenuItem
            // entries that have DropDownItems.
            foreach (ToolStripItem t in SelectionMenu.Items)
            {
                t.Text = GlobalFile.Language.GetString(t.Text);
                if (t is ToolStripMenuItem)
                    foreach (ToolStripItem tSub in ((ToolStripMenuItem)t).DropDownItems)
                        tSub.Text = GlobalFile.Language.GetString(tSub.Text);
            }
            foreach (ToolStripItem t in ImageMenu.Items)
                t.Text = GlobalFile.Language.GetString(t.Text);
            // Only ToolStripButton items get their tooltip translated; other item types in this
            // strip are skipped.
            foreach (ToolStripItem t in tlsPaintingTools.Items)
                if (t is ToolStripButton)
                    ((ToolStripButton)t).ToolTipText = GlobalFile.Language.GetString(((ToolStripButton)t).ToolTipText);
            // Tooltips
            var g = DescToolTip;
            // The tooltip keys are fixed language keys, not control texts. Each key pairs with the
            // control of the same meaning: colour channels, paint mode radios, gradient radios and
            // line width.
            g.SetToolTip(nudA, GlobalFile.Language.GetString("*LanneTecPaint_Alpha"));
            g.SetToolTip(nudR, GlobalFile.Language.GetString("*LanneTecPaint_Red"));
            g.SetToolTip(nudG, GlobalFile.Language.GetString("*LanneTecPaint_Green"));
            g.SetToolTip(nudB, GlobalFile.Language.GetString("*LanneTecPaint_Blue"));
            g.SetToolTip(rdbBorder, GlobalFile.Language.GetString("*LanneTecPaint_Border"));
            g.SetToolTip(rdbBorderFilling, GlobalFile.Language.GetString("*LanneTecPaint_BorderFilling"));
            g.SetToolTip(rdbFilling, GlobalFile.Language.GetString("*LanneTecPaint_Filling"));
            g.SetToolTip(rdbGradientNone, GlobalFile.Language.GetString("*LanneTecPaint_GradientNone"));
            g.SetToolTip(rdbGradientHorizontal, GlobalFile.Language.GetString("*LanneTecPaint_GradientHorizontal"));
            g.SetToolTip(rdbGradientVertical, GlobalFile.Language.GetString("*LanneTecPaint_GradientVertical"));
            g.SetToolTip(rdbGradientDiagonal1, GlobalFile.Language.GetString("*LanneTecPaint_GradientDiagonal1"));
            g.SetToolTip(rdbGradientDiagonal2, GlobalFile.Language.GetString("*LanneTecPaint_GradientDiagonal2"));
            g.SetToolTip(nudLineWidth, GlobalFile.Language.GetString("*LanneTecPaint_LineWidth"));
            g = null;

            // DockPanel Größe setzen
            GlobalFile.frmMain0.dockPanel.DefaultFloatWindowSize = new Size(300, 300);

            // Steuerelemente positionieren
            SetAlignment(_controlAlignment);

            // Schriften
            var fonts = new InstalledFontCollection();
            // Lists every installed font family by name, in the order the collection returns them.
            foreach (FontFamily font in fonts.Families)
                cmbFont.Items.Add(font.Name);
            fonts = null;
            // Preselects the first font only when at least one font was found; otherwise
            // SelectedIndex stays unset.
            if (cmbFont.Items.Count > 0) cmbFont.SelectedIndex = 0;
            // Comboboxen
            InitComboBoxes();
            // Pen
            tlbPen.Checked = true;
            // The selected and the last-selected tool both start as Pen, so the first tool switch
            // has a defined previous tool. Pen's saved line width is then loaded.
            _selectedTool = PaintItem.Pen;
            _lastSelectedTool = PaintItem.Pen;
            LoadPaintingToolSettings(PaintItem.Pen);
            // Zoom
            if (!tlbZoom2X.Checked || tlbZoom4X.Checked)
                tlbZoomNone.Checked = true;
            // Pen
            IntPtr ptr = ModApi.LoadCursorFromFile(Path.Combine(GlobalFile.SysPath, @"Cursors\LanneTecPaint_Pen.cur"));
            // A zero handle means the cursor file could not be loaded; _cursor then keeps whatever
            // value it had.
            if (ptr != IntPtr.Zero) _cursor = new Cursor(ptr);
        }

        /// <summary>
        /// Builds the 16x16 swatch images for the texture combo and loads the picture textures from
        /// the Textures folder. In cmbTexture, slot 0 is a plain fill and slots 1 to 4 are
        /// gradients from white to bckgrndClr. Slots 5 to 57 are hatch patterns, and a final "from
        /// image" entry follows. Every graphics object is disposed right after drawing.
        /// </summary>
        private void InitComboBoxes()
        {
            // BackColor
            cmbTexture.ImageList = new ImageList();
            // 58 slots: five gradient swatches (0–4) plus 53 hatch swatches (5–57). Only the first
            // five bitmaps are created here; the hatch loop creates the rest.
            Image[] imageList = new Image[58];
            for (int cnt = 0; cnt <= 4; cnt++)
                imageList[cnt] = new Bitmap(16, 16);
            Color bckgrndClr = Color.FromArgb(255, 0, 114, 188);
            Color fillClr = Color.White;
            // Keine
            Image bitmap = imageList[0];
            // Slot 0 is filled with bckgrndClr alone and stands for "no gradient".
            Graphics g = Graphics.FromImage(imageList[0]);
            SolidBrush clrBrsh = new SolidBrush(bckgrndClr);
            g.FillRectangle(clrBrsh, 0, 0, bitmap.Width, bitmap.Height);
            g.Dispose(); g = null; clrBrsh.Dispose(); clrBrsh = null; bitmap = null;
            // Each item's value is its slot number as a string, so item position and image slot
            // line up for 0 to 57.
            cmbTexture.Items.Add(new ImageComboBoxItem(GlobalFile.Language.GetString("*LanneTecPaint_GradientNone"), Conversions.ToString(0)));
            // Horizontal
            Image _image = imageList[1];
            Rectangle gRect = new Rectangle(0, 0, _image.Width, _image.Height);
            // The gradient swatches run from fillClr (white) to bckgrndClr. Only the
            // LinearGradientMode differs between slots 1 to 4.
            LinearGradientBrush gBrush = new LinearGradientBrush(gRect, fillClr, bckgrndClr, LinearGradientMode.Horizontal);
            g = Graphics.FromImage(imageList[1]);
            g.FillRectangle(gBrush, 0, 0, _image.Width, _image.Height);
            g.Dispose(); gBrush.Dispose(); g = null; gBrush = null; _image = null;
            cmbTexture.Items.Add(new ImageComboBoxItem(GlobalFile.Language.GetString("*LanneTecPaint_GradientHorizontal"), Conversions.ToString(1)));
            // Vertical
            Image image = imageList[2];
            gRect = new Rectangle(0, 0, image.Width, image.Height);
            gBrush = new LinearGradientBrush(gRect, fillClr, bckgrndClr, LinearGradientMode.Vertical);
            g = Graphics.FromImage(imageList[2]);
            g.FillRectangle(gBrush, 0, 0, image.Width, image.Height);
            g.Dispose(); gBrush.Dispose(); g = null; gBrush = null; image = null;
            cmbTexture.Items.Add(new ImageComboBoxItem(GlobalFile.Language.GetString("*LanneTecPaint_GradientVertical"), Conversions.ToString(2)));
            // forwardDiagonal
            image = imageList[3];
            gRect = new Rectangle(0, 0, image.Width, image.Height);
            gBrush = new LinearGradientBrush(gRect, fillClr, bckgrndClr, LinearGradientMode.ForwardDiagonal);
            g = Graphics.FromImage(imageList[3]);
            g.FillRectangle(gBrush, 0, 0, image.Width, image.Height);
            g.Dispose(); gBrush.Dispose(); g = null; gBrush = null; image = null;
            cmbTexture.Items.Add(new ImageComboBoxItem(GlobalFile.Language.GetString("*LanneTecPaint_GradientDiagonal1"), Conversions.ToString(3)));
            // backwardDiagonal
            image = imageList[4];
            gRect = new Rectangle(0, 0, image.Width, image.Height);
            gBrush = new LinearGradientBrush(gRect, fillClr, bckgrndClr, LinearGradientMode.BackwardDiagonal);
            g = Graphics.FromImage(imageList[4]);
            g.FillRectangle(gBrush, 0, 0, image.Width, image.Height);
            g.Dispose(); gBrush.Dispose(); g = null; gBrush = null; image = null;
            cmbTexture.Items.Add(new ImageComboBoxItem(GlobalFile.Language.GetString("*LanneTecPaint_GradientDiagonal2"), Conversions.ToString(4)));
            // HatchBrush
            for (int cnt = 5, loopTo = imageList.Length - 1; cnt <= loopTo; cnt++)
            {
                imageList[cnt] = new Bitmap(16, 16);
                // The slot number minus 5 gives the hatch style, so slot 5 draws HatchStyle 0 and
                // slot 57 draws HatchStyle 52. The foreground is bckgrndClr and the background is
                // white.
                HatchBrush brsh = new HatchBrush((HatchStyle)(cnt - 5), bckgrndClr, fillClr);
                g = Graphics.FromImage(imageList[cnt]);
                g.FillRectangle(brsh, 0, 0, imageList[cnt].Width, imageList[cnt].Height);
                g.Dispose(); g = null;
                // The language key number is zero-padded to two digits. Slot 7 reads the key
                // "*LanneTecPaint_Texture_02".
                cmbTexture.Items.Add(new ImageComboBoxItem(GlobalFile.Language.GetString("*LanneTecPaint_Texture_" + Strings.Format(cnt - 5, "00")), Conversions.ToString(cnt)));
                brsh.Dispose(); brsh = null;
            }
            // From Image
            cmbTexture.Items.Add(new ImageComboBoxItem(GlobalFile.Language.GetString("*LanneTecPaint_Texture_FromImage"), Conversions.ToString(99)));
            // The 58 bitmaps go into the ImageList in slot order, so image index equals item slot.
            cmbTexture.ImageList.Images.AddRange(imageList);
            cmbTexture.DropDownWidth = 200;
            cmbTexture.DropDownHeight = 500;
            // *****************
            // ImageTexture
            // *****************
            string appDir = Path.Combine(GlobalFile.AppPath, "Textures");
            // Only files whose lower-cased extension is in this list are taken. For example,
            // "Wood.PNG" matches, and a ".tif" file is skipped.
            string[] imageExtensions = new[] { ".bmp", ".png", ".jpg", ".jpeg", ".gif" };
            FileStream fStream = null;
            List<Image> imgArray = new List<Image>();
            if (Directory.Exists(appDir))
            {
                var imageLocations = Directory.GetFiles(appDir);
                if (imageLocations != null && imageLocations.Length > 0)
                {
                    var itemIdx = 0;
                    foreach (string img in imageLocations)
                    {
                        // Path.GetExtension includes the dot, which is why the list entries start
                        // with ".".
                        if (Array.IndexOf(imageExtensions, Path.GetExtension(img).ToLower()) > -1)
                        {
                            try
                            {
                                // The combo entry, its path in _ImageTextures and the running
                                // index are added before the image is read. The display name is
                                // the file name without extension.
                                cmbImageTexture.Items.Add(new ImageComboBoxItem(Path.GetFileNameWithoutExtension(img), Conversions.ToString(itemIdx)));
                                _ImageTextures.Add(img);
                                itemIdx = itemIdx + 1;
                                // The file is read through its own stream, which is closed right
                                // after a copy of the image is made.
                                fStream = new FileStream(img, FileMode.Open, FileAccess.Read);
                                // GDI+ needs the source stream open for the whole life of an image
                                // made by Image.FromStream. Copying it into a new Bitmap lets the
                                // stream close while the copy stays usable.
                                using (Image texturImage = Image.FromStream(fStream)) imgArray.Add(new Bitmap(texturImage));
                                fStream.Close();
                                fStream.Dispose();
                                fStream = null;
                            }
                            catch (Exception ex)
                            {
                                // A file that cannot be read is logged, and the loop goes on with
                                // the next file.
                                GlobalFile.WriteToErrorLog(ex.ToString());
                            }
                        }
                    }
                }
            }
            // The image list is built from the bitmaps that loaded, in file order.
            cmbImageTexture.ImageList = new ImageList();
            cmbImageTexture.ImageList.Images.AddRange(imgArray.ToArray());
            imgArray = null;
            // fStream is still set here only when the last read threw before its stream was
            // closed.
            if (fStream != null) { fStream.Dispose(); fStream = null; }
            appDir = null; imageExtensions = null;
            cmbImageTexture.DropDownWidth = 200;
            cmbImageTexture.DropDownHeight = 500;
        }

        /// <summary>
        /// Writes colours, layout, float position and dock state into the LanneTecPaintSettings
        /// node of VSettings.xml. Any other content of the file is kept, because the file is loaded
        /// first and only these child nodes are created or overwritten.
        /// </summary>
        public void SaveSettings()
        {
            // The file name is fixed as VSettings.xml in SysPath. SavePaintingToolSettings uses
            // the same file and the same root and child element names.
            string file = Path.Combine(GlobalFile.SysPath, @"VSettings.xml");
            try
            {
                var xDoc = new XmlDocument();
                XmlNode xVMain = null, xV = null, xVP = null;
                if (File.Exists(file))
                {
                    xDoc.Load(file);
                    // When the file exists but has no ValvoTra_Settings root, xV stays null. The
                    // first xV lookup below then throws, and the general catch reports the error.
                    xVMain = xDoc[@"ValvoTra_Settings"];
                    if (xVMain != null)
                    {
                        xV = xVMain[@"LanneTecPaintSettings"];
                        if (xV == null) xV = xVMain.AppendChild(xDoc.CreateElement(@"LanneTecPaintSettings"));
                    }
                }
                else
                {
                    // With no file yet, a new root and an empty LanneTecPaintSettings node are
                    // created and filled below.
                    xVMain = xDoc.AppendChild(xDoc.CreateElement(@"ValvoTra_Settings"));
                    xV = xVMain.AppendChild(xDoc.CreateElement(@"LanneTecPaintSettings"));
                }
                xVP = xV[@"PrimaryColor"];
                if (xVP == null) xVP = xV.AppendChild(xDoc.CreateElement(@"PrimaryColor"));
                // Colours are stored as the signed ARGB integer. For example, opaque white is
                // written as "-1".
                xVP.InnerText = lblPrimaryColor.BackColor.ToArgb().ToString();
                xVP = xV[@"SecondaryColor"];
                if (xVP == null) xVP = xV.AppendChild(xDoc.CreateElement(@"SecondaryColor"));
                xVP.InnerText = lblSecondaryColor.BackColor.ToArgb().ToString();
                xVP = xV[@"ControlAlignment"];
                if (xVP == null) xVP = xV.AppendChild(xDoc.CreateElement(@"ControlAlignment"));
                xVP.InnerText = _controlAlignment.ToString();
                xVP = xV[@"FloatLocation"];
                if (xVP == null) xVP = xV.AppendChild(xDoc.CreateElement(@"FloatLocation"));
                // Stored as "X;Y", for example "120;80". The values come from the last position
                // seen while floating, not from the current location.
                xVP.InnerText = _floatLocation.X + @";" + _floatLocation.Y;
                xVP = xV[@"LastDockState"];
                if (xVP == null) xVP = xV.AppendChild(xDoc.CreateElement(@"LastDockState"));
                // Writes the live DockState at the moment of saving, by its enum name.
                xVP.InnerText = DockState.ToString();
                xDoc.Save(file);
            }
            catch (UnauthorizedAccessException ex)
            {
                // Access errors get their own message text; any other failure uses the general
                // message below. Both are logged first.
                GlobalFile.WriteToErrorLog(ex.ToString());
                Interaction.MsgBox(GlobalFile.Language.GetString("*AccessErrorSettings"), MsgBoxStyle.Exclamation);
            }
            catch (Exception ex)
            {
                GlobalFile.WriteToErrorLog(ex.ToString());
                Interaction.MsgBox(GlobalFile.Language.GetString("*UnknownErrorSettings"), MsgBoxStyle.Exclamation);
            }
        }

        #endregion

        #region props

        public DockState LastDockState
        {
            get { return _lastDockState; }
        }

        /// <summary>
        /// Returns the alignment that the load handler passes to SetAlignment and that SaveSettings
        /// writes out.
        /// </summary>
        public ControlAlignment ControlAlignment
        {
            get { return _controlAlignment; }
        }

        #endregion

        #region events
        /// <summary>
        /// The eraser cursor is drawn at the chosen width in the secondary colour, so it is rebuilt
        /// whenever the width changes. For the polygon tool, a width change instead ends the
        /// polygon in progress.
        /// </summary>
        private void nudLineWidth_ValueChanged(object sender, EventArgs e)
        {
            // Cursor ändern
            if (_selectedTool == PaintItem.Rubber)
                _cursor = GetRubberCursor(Convert.ToInt32(nudLineWidth.Value), lblSecondaryColor.BackColor);
            // Polygon beenden
            else if (_selectedTool == PaintItem.Polygon)
                finishPolygon();
        }

        /// <summary>
        /// Each tick moves the dash offset on by one and redraws _Selection, which makes the
        /// selection outline move. Nothing happens when there is no selection.
        /// </summary>
        private void tmrSelection_Tick(object sender, EventArgs e)
        {
            if (_Selection != null)
            {
                _dashoffset = _dashoffset + 1d;
                if (_dashoffset == double.MaxValue) _dashoffset = 0d;
                _Selection.Invalidate(false);
            }
        }

        private void frmLanneTecPaint_Shown(object sender, EventArgs e)
        {
            // Field properties stay locked from the moment the window is shown until it closes;
            // the dock sizes taken here come back in FormClosing.
            GetDockPaneSizes();
            // FormClosing undoes this lock by calling UnlockFieldProperties.
            LockFieldProperties();
        }

        /// <summary>
        /// Alt+V closes the window only when Alt is the sole modifier held. Ctrl+Alt+V, for
        /// example, is ignored.
        /// </summary>
        private void frmLanneTecPaint_KeyDown(object sender, KeyEventArgs e)
        {
            // schließen über [Alt + V]
            if (ModifierKeys == Keys.Alt && e.KeyCode == Keys.V) Close();
        }

        private void frmLanneTecPaint_LocationChanged(object sender, EventArgs e)
        {
            // The position is recorded only while floating, so docking the window later keeps the
            // last floating position for SaveSettings.
            if (DockState == DockState.Float)
            {
                // The values come from the float window that holds the pane, not from the form's
                // own Left and Top.
                _floatLocation.X = FloatPane.FloatWindow.Left;
                _floatLocation.Y = FloatPane.FloatWindow.Top;
            }
        }
        #endregion

        #region private

        /// <summary>
        /// Saves the options of one drawing tool under an element named after the tool, inside
        /// LanneTecPaintSettings. Each tool writes only the values it uses. Failures are logged but
        /// not shown to the user.
        /// </summary>
        private void SavePaintingToolSettings(PaintItem tool)
        {
            try
            {
                string file = Path.Combine(GlobalFile.SysPath, @"VSettings.xml");
                var xDoc = new XmlDocument();
                XmlNode xVMain = null, xV = null, xVT = null, xVTP = null, xVI = null;
                if (File.Exists(file))
                {
                    xDoc.Load(file);
                    xVMain = xDoc[@"ValvoTra_Settings"];
                    if (xVMain != null)
                    {
                        xV = xVMain[@"LanneTecPaintSettings"];
                        if (xV == null) xV = xVMain.AppendChild(xDoc.CreateElement(@"LanneTecPaintSettings"));
                    }
                }
                else
                {
                    xVMain = xDoc.AppendChild(xDoc.CreateElement(@"ValvoTra_Settings"));
                    xV = xVMain.AppendChild(xDoc.CreateElement(@"LanneTecPaintSettings"));
                }
                // An existing element for the tool is reused, so child nodes it already has and
                // that this tool does not write stay as they were.
                xVT = xV[tool.ToString()];
                if (xVT == null) xVT = xV.AppendChild(xDoc.CreateElement(tool.ToString()));
                switch (tool)
                {
                    // Pen, Line and Rubber store only the line width, as the decimal text of
                    // nudLineWidth.
                    case PaintItem.Pen:
                    case PaintItem.Line:
                    case PaintItem.Rubber:
                        xVTP = xVT[@"LineWidth"];
                        if (xVTP == null) xVTP = xVT.AppendChild(xDoc.CreateElement(@"LineWidth"));
                        xVTP.InnerText = nudLineWidth.Value.ToString();
                        break;
                    case PaintItem.Rectangle:
                    case PaintItem.Ellipse:
                    case PaintItem.Polygon:
                        // LineWidth
                        xVTP = xVT[@"LineWidth"];
                        if (xVTP == null) xVTP = xVT.AppendChild(xDoc.CreateElement(@"LineWidth"));
                        xVTP.InnerText = nudLineWidth.Value.ToString();
                        // PaintMode
                        xVTP = xVT[@"PaintMode"];
                        if (xVTP == null) xVTP = xVT.AppendChild(xDoc.CreateElement(@"PaintMode"));
                        // switch (true) picks the first radio button that is checked. If none of
                        // the three is checked, PaintMode keeps its earlier text, or stays empty
                        // when the node was just created.
                        switch (true)
                        {
                            case var @case when @case == rdbBorder.Checked:
                                {
                                    xVTP.InnerText = PaintMode.BorderOnly.ToString();
                                    break;
                                }

                            case var case1 when case1 == rdbBorderFilling.Checked:
                                {
                                    xVTP.InnerText = PaintMode.BorderWithFilling.ToString();
                                    break;
                                }

                            case var case2 when case2 == rdbFilling.Checked:
                                {
                                    xVTP.InnerText = PaintMode.FullFill.ToString();
                                    break;
                                }
                        }
                        // Gradient
                        xVTP = xVT[@"Gradient"];
                        if (xVTP == null) xVTP = xVT.AppendChild(xDoc.CreateElement(@"Gradient"));
                        // The gradient choice follows the same rule: the first checked gradient
                        // radio is stored by its ColorGradient name. Nothing changes when none is
                        // checked.
                        switch (true)
                        {
                            case var case3 when case3 == rdbGradientNone.Checked:
                                {
                                    xVTP.InnerText = ColorGradient.None.ToString();
                                    break;
                                }

                            case var case4 when case4 == rdbGradientHorizontal.Checked:
                                {
                                    xVTP.InnerText = ColorGradient.Horizontal.ToString();
                                    break;
                                }

                            case var case5 when case5 == rdbGradientVertical.Checked:
                                {
                                    xVTP.InnerText = ColorGradient.Vertical.ToString();
                                    break;
                                }

                            case var case6 when case6 == rdbGradientDiagonal1.Checked:
                                {
                                    xVTP.InnerText = ColorGradient.DiagonalForward.ToString();
                                    break;
                                }

                            case var case7 when case7 == rdbGradientDiagonal2.Checked:
                                {
                                    xVTP.InnerText = ColorGradient.DiagonalBackward.ToString();
                                    break;
                                }
                        }
                        // FillEffect
                        xVTP = xVT[@"FillEffect"];
                        if (xVTP == null) xVTP = xVT.AppendChild(xDoc.CreateElement(@"FillEffect"));
                        // Stores the combo position rather than the item value; -1 is written when
                        // nothing is selected.
                        xVTP.InnerText = cmbTexture.SelectedIndex.ToString();
                        // ImageTexture
                        xVTP = xVT[@"ImageTexture"];
                        if (xVTP == null) xVTP = xVT.AppendChild(xDoc.CreateElement(@"ImageTexture"));
                        xVTP.InnerText = cmbImageTexture.SelectedIndex.ToString();
                        break;
                    // Fill tools keep only the texture choice and the picture texture choice, with
                    // no line width or paint mode.
                    case PaintItem.Bucket:
                    case PaintItem.ReplaceColor:
                        // FillEffect
                        xVTP = xVT[@"FillEffect"];
                        if (xVTP == null) xVTP = xVT.AppendChild(xDoc.CreateElement(@"FillEffect"));
                        xVTP.InnerText = cmbTexture.SelectedIndex.ToString();
                        // ImageTexture
                        xVTP = xVT[@"ImageTexture"];
                        if (xVTP == null) xVTP = xVT.AppendChild(xDoc.CreateElement(@"ImageTexture"));
                        xVTP.InnerText = cmbImageTexture.SelectedIndex.ToString();
                        break;
                    // Pipette and both selection tools still get their empty tool element created,
                    // but no values are written.
                    case PaintItem.Pipette:
                        // nichts zu tun
                        break;
                    case PaintItem.RectangleSelect:
                        break;
                    case PaintItem.FreeHandSelect:
                        break;
                    // For text, the line-width field serves as the font size.
                    case PaintItem.Text:
                        // LineWidth -> Größe
                        xVTP = xVT[@"LineWidth"];
                        if (xVTP == null) xVTP = xVT.AppendChild(xDoc.CreateElement(@"LineWidth"));
                        xVTP.InnerText = nudLineWidth.Value.ToString();
                        // Gradient
                        xVTP = xVT[@"Gradient"];
                        if (xVTP == null) xVTP = xVT.AppendChild(xDoc.CreateElement(@"Gradient"));
                        switch (true)
                        {
                            case var case8 when case8 == rdbGradientNone.Checked:
                                {
                                    xVTP.InnerText = ColorGradient.None.ToString();
                                    break;
                                }

                            case var case9 when case9 == rdbGradientHorizontal.Checked:
                                {
                                    xVTP.InnerText = ColorGradient.Horizontal.ToString();
                                    break;
                                }

                            case var case10 when case10 == rdbGradientVertical.Checked:
                                {
                                    xVTP.InnerText = ColorGradient.Vertical.ToString();
                                    break;
                                }

                            case var case11 when case11 == rdbGradientDiagonal1.Checked:
                                {
                                    xVTP.InnerText = ColorGradient.DiagonalForward.ToString();
                                    break;
                                }

                            case var case12 when case12 == rdbGradientDiagonal2.Checked:
                                {
                                    xVTP.InnerText = ColorGradient.DiagonalBackward.ToString();
                                    break;
                                }
                        }
                        // Font
                        xVTP = xVT[@"Font"];
                        if (xVTP == null) xVTP = xVT.AppendChild(xDoc.CreateElement(@"Font"));
                        // If no font is selected, SelectedItem is null and this line throws. The
                        // catch below then logs it and skips the save for this call.
                        xVTP.InnerText = cmbFont.SelectedItem.ToString();
                        // FontStyle Bold
                        xVTP = xVT[@"Bold"];
                        if (xVTP == null) xVTP = xVT.AppendChild(xDoc.CreateElement(@"Bold"));
                        // Flags are written as numbers, not as True/False text, and a cleared box
                        // gives "0".
                        xVTP.InnerText = Conversions.ToString((byte)-Convert.ToInt32(chkBold.Checked));
                        // FontStyle Italic
                        xVTP = xVT[@"Italic"];
                        if (xVTP == null) xVTP = xVT.AppendChild(xDoc.CreateElement(@"Italic"));
                        xVTP.InnerText = Conversions.ToString((byte)-Convert.ToInt32(chkItalic.Checked));
                        // FontStyle Underlined
                        xVTP = xVT[@"Underlined"];
                        if (xVTP == null) xVTP = xVT.AppendChild(xDoc.CreateElement(@"Underlined"));
                        xVTP.InnerText = Conversions.ToString((byte)-Convert.ToInt32(chkUnderlined.Checked));
                        // chkDropShadow
                        xVTP = xVT[@"DropShadow"];
                        if (xVTP == null) xVTP = xVT.AppendChild(xDoc.CreateElement(@"DropShadow"));
                        xVTP.InnerText = Conversions.ToString((byte)-Convert.ToInt32(chkDropShadow.Checked));
                        // FillEffect
                        xVTP = xVT[@"FillEffect"];
                        if (xVTP == null) xVTP = xVT.AppendChild(xDoc.CreateElement(@"FillEffect"));
                        xVTP.InnerText = cmbTexture.SelectedIndex.ToString();
                        // ImageTexture
                        xVTP = xVT[@"ImageTexture"];
                        if (xVTP == null) xVTP = xVT.AppendChild(xDoc.CreateElement(@"ImageTexture"));
                        xVTP.InnerText = cmbImageTexture.SelectedIndex.ToString();
                        break;
                    // Import options sit one level deeper, in an ImageImport element inside the
                    // tool's own ImageImport element. For example, the path ends up in
                    // LanneTecPaintSettings/ImageImport/ImageImport/ImportPath.
                    case PaintItem.ImageImport:
                        xVTP = xVT[@"ImageImport"];
                        if (xVTP == null) xVTP = xVT.AppendChild(xDoc.CreateElement(@"ImageImport"));
                        // _imgImportPath
                        xVI = xVTP[@"ImportPath"];
                        if (xVI == null) xVI = xVTP.AppendChild(xDoc.CreateElement(@"ImportPath"));
                        xVI.InnerText = _imgImportPath;
                        // _imgImportAdjustSelection
                        xVI = xVTP[@"AdjustSelection"];
                        if (xVI == null) xVI = xVTP.AppendChild(xDoc.CreateElement(@"AdjustSelection"));
                        xVI.InnerText = Conversions.ToString((byte)-Convert.ToInt32(_imgImportAdjustSelection));
                        // _imgImportKeepAspectRatio
                        xVI = xVTP[@"KeepAspectRatio"];
                        if (xVI == null) xVI = xVTP.AppendChild(xDoc.CreateElement(@"KeepAspectRatio"));
                        xVI.InnerText = Conversions.ToString((byte)-Convert.ToInt32(_imgImportKeepAspectRatio));
                        // _imgimportWidthHeight
                        xVI = xVTP[@"WidthHeight"];
                        if (xVI == null) xVI = xVTP.AppendChild(xDoc.CreateElement(@"WidthHeight"));
                        xVI.InnerText = Conversions.ToString((byte)-Convert.ToInt32(_imgimportWidthHeight));
                        break;
                }
                // The whole document is saved back, so settings of other tools and of SaveSettings
                // stay in the file.
                xDoc.Save(file);
            }
            catch (Exception ex)
            {
                // Unlike SaveSettings, a failure here is only logged, so closing the window is not
                // interrupted by a message box.
                GlobalFile.WriteToErrorLog(ex.ToString());
            }
        }

        #endregion
    }
}
