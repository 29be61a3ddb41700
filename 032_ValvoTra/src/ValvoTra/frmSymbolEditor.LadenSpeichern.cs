/*
 * Rotates a floating selection, resizes the whole symbol bitmap, reads PNG or BMP files into
 * _symbol and writes them back, and stores per-tool paint settings in an XML file. The shared
 * state is _symbol with its _imgGraphics drawing surface, the path and extension that LoadImage
 * keeps for SaveImage, the undo stack filled before a destructive change, and _changeFlag, which
 * is set after edits. Exceptions are written to the error log instead of being passed on, and
 * LoadImage and SaveImage also show them in a message box. The line-width control also holds the
 * font size, so SetTextMode has to set its range before Text settings are loaded.
 */
using System;
using System.Drawing;
using System.Windows.Forms;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;

namespace ValvoTra
{
    public partial class frmSymbolEditor : Form
    {
        /// <summary>
        /// Rotates the floating selection image by a quarter or half turn. On the first change
        /// after a selection is made, it also erases the selected area from the symbol, so the
        /// rotated copy is no longer shown over its unrotated source. Nothing happens when there is
        /// no selection or the selection has no image.
        /// </summary>
        private void RotateSelection(System.Drawing.RotateFlipType mode)
        {
            if (_Selection is object && _Selection.Image is object)
            {
                // The undo snapshot is taken only on the first change to a selection, while
                // _symbol still holds the untouched pixels. One undo step then restores the state
                // from before the selection was lifted, however many rotations follow.
                if (_FirstSelectionMove)
                {
                    PushToUndoStack(_symbol);
                }

                // Only these three rotations have a case, and the image is rotated only inside it.
                // Any other RotateFlipType leaves the image unchanged, but the flag updates after
                // the switch still run.
                switch (mode)
                {
                    case System.Drawing.RotateFlipType.Rotate90FlipNone:
                    case System.Drawing.RotateFlipType.Rotate270FlipNone:
                    case System.Drawing.RotateFlipType.Rotate180FlipNone:
                        {
                            // clear the original area of the selection
                            if (_FirstSelectionMove)
                            {
                                // A null Region marks a rectangular selection, and a region marks
                                // a free-hand shape. The area is filled with the secondary colour,
                                // which is used as the background colour here.
                                if (_Selection.Region is null)
                                {
                                    // Rectangle Selection
                                    if (_zoomfactor > 1)
                                    {
                                        // The selection's bounds are in panel coordinates, so the
                                        // scroll offset is added and the sum is divided by the
                                        // zoom to get image pixels. For example, at zoom 2 with
                                        // Left 40 and a horizontal scroll of 20, filling starts at
                                        // image x (40 + 20) / 2 = 30, and a width of 50 covers 25
                                        // image pixels.
                                        _imgGraphics.FillRectangle(new SolidBrush(lblSecondaryColor.BackColor), (_Selection.Left + pnlSymbol.HorizontalScroll.Value) / _zoomfactor, (_Selection.Top + pnlSymbol.VerticalScroll.Value) / _zoomfactor, _Selection.Width / _zoomfactor, _Selection.Height / _zoomfactor);
                                    }
                                    else
                                    {
                                        // At zoom 1 or less, panel pixels and image pixels are
                                        // treated as the same, so only the scroll offset is added.
                                        _imgGraphics.FillRectangle(new SolidBrush(lblSecondaryColor.BackColor), _Selection.Left + pnlSymbol.HorizontalScroll.Value, _Selection.Top + pnlSymbol.VerticalScroll.Value, _Selection.Width, _Selection.Height);
                                    }
                                }
                                else if (_zoomfactor <= 1)
                                {
                                    // only with zoom = 100% freeHand selections are clearable
                                    _imgGraphics.TranslateTransform(_Selection.Left + pnlSymbol.HorizontalScroll.Value, _Selection.Top + pnlSymbol.VerticalScroll.Value);
                                    // The selection region is relative to the selection's own
                                    // top-left corner. The transform above moves the origin to
                                    // that corner on the image, so the region lands in the right
                                    // place. Free-hand areas are erased only at zoom 1 or less,
                                    // because no zoom scaling is applied to the region here.
                                    _imgGraphics.FillRegion(new SolidBrush(lblSecondaryColor.BackColor), _Selection.Region);
                                    // Undoes the translation exactly, so later drawing through the
                                    // shared _imgGraphics is not shifted.
                                    _imgGraphics.TranslateTransform(-_Selection.Left - pnlSymbol.HorizontalScroll.Value, -_Selection.Top - pnlSymbol.VerticalScroll.Value);
                                }

                                // From here on the selection floats above the symbol, so the next
                                // rotation must not erase the image area a second time.
                                _FirstSelectionMove = false;
                            }

                            // actually Rotate and Flip the Selected Image
                            if (mode == RotateFlipType.Rotate90FlipNone | mode == RotateFlipType.Rotate270FlipNone)
                            {
                                // swap width <-> height
                                if (_Selection.Width != _Selection.Height)
                                {
                                    // A quarter turn swaps the selection's sides, so a 30x10
                                    // selection becomes 10x30. A square selection keeps its size,
                                    // and a half turn keeps both sides.
                                    int swap = _Selection.Width;
                                    _Selection.Width = _Selection.Height;
                                    _Selection.Height = swap;
                                }
                            }

                            // If the resized selection now sticks out past the panel's right edge,
                            // it is moved left by the overflow. For example, with a panel width of
                            // 100, no scroll, Left 80 and Width 30, the overflow is 80 + 30 - 100
                            // = 10, so Left becomes 70.
                            if (_Selection.Left + _Selection.Width + pnlSymbol.HorizontalScroll.Value > pnlSymbol.Width)
                                _Selection.Left -= _Selection.Left + _Selection.Width + pnlSymbol.HorizontalScroll.Value - pnlSymbol.Width;
                            // The same clamp is applied on the vertical axis, so the selection's
                            // bottom edge stays within the panel height after a quarter turn makes
                            // it taller.
                            if (_Selection.Top + _Selection.Height + pnlSymbol.VerticalScroll.Value > pnlSymbol.Height)
                                _Selection.Top -= _Selection.Top + _Selection.Height + pnlSymbol.VerticalScroll.Value - pnlSymbol.Height;

                            // Rotates the selection's bitmap in place. The selection bounds were
                            // already swapped above, so they match the new image size.
                            _Selection.Image.RotateFlip(mode);
                            break;
                        }
                }

                // Also set here, so that a call with a mode outside the switch still counts as the
                // first change, after the undo snapshot was taken above.
                _FirstSelectionMove = false;
                _changeFlag = true;
            }
        }
        /// <summary>
        /// Asks for a new size with frmSymbolSize and replaces _symbol with a bitmap of that size.
        /// The old pixels are either stretched to fill it or copied unscaled into its top-left
        /// corner. If the size is unchanged or the dialog is cancelled, nothing happens. The dialog
        /// is disposed in the finally block in every case.
        /// </summary>
        private void ResizeSymbol()
        {
            frmSymbolSize dlgSize = null;
            Image newSymbol = null;
            try
            {
                if (_symbol is object)
                {
                    dlgSize = new frmSymbolSize(true);
                    if (dlgSize.ShowDialog() == DialogResult.OK)
                    {
                        int width = dlgSize.symbolWidth;
                        int height = dlgSize.symbolHeight;
                        bool stretch = dlgSize.stretchImage;
                        // Only a real size change leads to work. Confirming the same width and
                        // height creates no undo entry and does not mark the symbol as changed.
                        if (width != _symbol.Width || height != _symbol.Height)
                        {
                            // The zoom is set back to 1 before the panel is resized below, which
                            // sets the panel size to the image's pixel size.
                            if (_zoomfactor > 1)
                                SetZoom(1);
                            PushToUndoStack(_symbol);
                            // The new bitmap keeps the old pixel format, so an image with an alpha
                            // channel keeps it after resizing.
                            newSymbol = new Bitmap(width, height, _symbol.PixelFormat);
                            // _imgGraphics is the drawing surface for _symbol. The old surface is
                            // released and a new one is created on the new bitmap, so every later
                            // drawing call goes to the image that is about to become _symbol.
                            _imgGraphics.Dispose();
                            _imgGraphics = Graphics.FromImage(newSymbol);
                            // 32-bit formats start out fully transparent, and every other format
                            // starts white. Either fill is what remains visible where the old
                            // image does not cover the new one.
                            switch (newSymbol.PixelFormat)
                            {
                                case System.Drawing.Imaging.PixelFormat.Format32bppArgb:
                                case System.Drawing.Imaging.PixelFormat.Format32bppPArgb:
                                case System.Drawing.Imaging.PixelFormat.Format32bppRgb:
                                    {
                                        _imgGraphics.Clear(Color.Transparent);
                                        break;
                                    }
                                default:
                                    {
                                        _imgGraphics.Clear(Color.White);
                                        break;
                                    }
                            }

                            // Stretch mode scales the old image to fill the new size exactly, for
                            // example from 32x32 to 64x48.
                            if (stretch)
                            {
                                // Nearest-neighbour scaling with a half-pixel offset copies whole
                                // source pixels, so edges stay sharp instead of being blended, and
                                // the image is not shifted by half a pixel. Both settings are
                                // reset afterwards, because _imgGraphics is used for later
                                // drawing.
                                _imgGraphics.PixelOffsetMode = System.Drawing.Drawing2D.PixelOffsetMode.Half;
                                _imgGraphics.InterpolationMode = System.Drawing.Drawing2D.InterpolationMode.NearestNeighbor;
                                _imgGraphics.DrawImage(_symbol, 0, 0, newSymbol.Width, newSymbol.Height);
                                _imgGraphics.PixelOffsetMode = System.Drawing.Drawing2D.PixelOffsetMode.Default;
                                _imgGraphics.InterpolationMode = System.Drawing.Drawing2D.InterpolationMode.Default;
                            }
                            else
                            {
                                // Without stretching, the old image is drawn from the top-left
                                // corner with no target size. Enlarging leaves the cleared fill
                                // along the right and bottom, and shrinking cuts off those sides.
                                _imgGraphics.DrawImage(_symbol, 0, 0);
                            }

                            // The old bitmap is disposed only after it has been drawn onto the new
                            // one. It was passed to PushToUndoStack above, so that method must
                            // keep its own copy if undo is to work after this disposal.
                            _symbol.Dispose();
                            _symbol = newSymbol;
                            // The panel is resized to the new pixel size and given the new image,
                            // and the size label shows the new width x height, for example
                            // "64x48".
                            pnlSymbol.Width = _symbol.Width;
                            pnlSymbol.Height = _symbol.Height;
                            pnlSymbol.SetImage(_symbol);
                            lblSize.Text = Conversions.ToString(_symbol.Width) + "x" + Conversions.ToString(_symbol.Height);
                            _changeFlag = true;
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                ProjectData.SetProjectError(ex);
                var exToLog = ex;
                GlobalFile.WriteToErrorLog(exToLog.ToString());
                ProjectData.ClearProjectError();
            }
            finally
            {
                if (dlgSize is object)
                {
                    dlgSize.Dispose();
                    dlgSize = null;
                }
            }
        }

        /// <summary>
        /// Loads a PNG or BMP file into _symbol and sets up the drawing surface, panel size and
        /// labels for it. Other extensions, a null or empty path, or a missing file leave the
        /// editor unchanged without any message. With saveBackupImage set, an independent copy of
        /// the loaded image is also kept in _backupSymbol.
        /// </summary>
        private void LoadImage(string path, bool saveBackupImage = false)
        {
            System.IO.FileStream fs = null;
            string ext = null;
            try
            {
                if (path is object && path != string.Empty && System.IO.File.Exists(path))
                {
                    ext = System.IO.Path.GetExtension(path);
                    bool reTrue = true;
                    // The extension is compared without regard to case, so ".PNG" and ".Bmp" are
                    // accepted too. The two tests are joined with a non-short-circuit OR, so both
                    // comparisons always run.
                    if ((string.Compare(ext, ".png", true) == 0) == reTrue | (string.Compare(ext, ".bmp", true) == 0) == reTrue)
                    {
                        // Path and extension are stored before the file is read. SaveImage uses
                        // them to pick the target file and format.
                        _path = path;
                        _fileExt = ext;
                        // The file is copied into memory and the image is built from that copy.
                        // GDI+ needs the source stream for as long as the image lives, so this
                        // lets the file stream be closed in finally. The file is then not held
                        // open, and SaveImage can overwrite the same path.
                        fs = new System.IO.FileStream(path, System.IO.FileMode.Open, System.IO.FileAccess.Read);
                        var ms = new System.IO.MemoryStream();
                        fs.CopyTo(ms);
                        ms.Position = 0;
                        // The stream is reset to position 0 after the copy, because CopyTo leaves
                        // it at the end and FromStream would otherwise find no data.
                        _symbol = Image.FromStream(ms);
                        // CheckPictureFormat runs before the drawing surface is created, so the
                        // Graphics object is built on whatever _symbol holds after that call.
                        CheckPictureFormat();
                        _imgGraphics = Graphics.FromImage(_symbol);
                        pnlSymbol.Width = _symbol.Width;
                        pnlSymbol.Height = _symbol.Height;
                        if (_fileExt is object)
                            lblExtension.Text = _fileExt.ToUpper();
                        else
                            lblExtension.Text = "---";
                        if (_symbol is object)
                            lblSize.Text = Conversions.ToString(_symbol.Width) + "x" + Conversions.ToString(_symbol.Height);
                        else
                            lblSize.Text = "---x---";
                        // new Bitmap(_symbol) makes a separate bitmap, so later edits to _symbol
                        // do not change the backup.
                        if (saveBackupImage)
                            _backupSymbol = new Bitmap(_symbol);
                    }
                }
            }
            catch (Exception ex)
            {
                // Load errors, such as a damaged image file, are shown to the user and logged.
                // Fields set before the failure, such as _path and _fileExt, keep their new
                // values.
                ProjectData.SetProjectError(ex);
                var exToLog = ex;
                Interaction.MsgBox(exToLog.ToString(), Constants.vbOKOnly);
                GlobalFile.WriteToErrorLog(exToLog.ToString());
                ProjectData.ClearProjectError();
            }
            finally
            {
                // The file stream is closed whether loading succeeded or not. The image does not
                // depend on it, because it was built from the in-memory copy.
                if (fs is object)
                {
                    fs.Close();
                    fs.Dispose();
                    fs = null;
                }
            }
        }

        /// <summary>
        /// Writes _symbol back to the path remembered by LoadImage, using the format that matches
        /// the remembered extension, compared without regard to case. For any other extension
        /// nothing is written and no message is shown. Write errors are shown in a message box and
        /// logged.
        /// </summary>
        private void SaveImage()
        {
            try
            {
                bool reTrue = true;
                if ((string.Compare(_fileExt, ".png", true) == 0) == reTrue)
                {
                    _symbol.Save(_path, System.Drawing.Imaging.ImageFormat.Png);
                }
                else if ((string.Compare(_fileExt, ".bmp", true) == 0) == reTrue)
                {
                    _symbol.Save(_path, System.Drawing.Imaging.ImageFormat.Bmp);
                }
            }
            catch (Exception ex)
            {
                ProjectData.SetProjectError(ex);
                var exToLog = ex;
                Interaction.MsgBox(exToLog.ToString(), Constants.vbOKOnly);
                GlobalFile.WriteToErrorLog(exToLog.ToString());
                ProjectData.ClearProjectError();
            }
            finally
            {
            }
        }

        /// <summary>
        /// Reads the stored settings for one tool from VSettings.xml in the system path and applies
        /// them to the paint controls. Settings are stored under ValvoTra_Settings, then
        /// LanneTecPaintSettings, then an element named after the tool's enum name. A missing file,
        /// a missing tool element or a missing value leaves the controls as they are. Values that
        /// do not parse are skipped, and errors are only logged.
        /// </summary>
        private void LoadPaintingToolSettings(LanneTecPaint.PaintItem tool)
        {
            try
            {
                string file = System.IO.Path.Combine(GlobalFile.SysPath, "VSettings.xml");
                var doc = new System.Xml.XmlDocument();
                System.Xml.XmlNode paintSettingsNode = null;
                // The LanneTecPaintSettings element is added only to the in-memory document.
                // Nothing is saved here, so the file is changed only by SavePaintingToolSettings.
                if (System.IO.File.Exists(file))
                {
                    doc.Load(file);
                    var root = doc["ValvoTra_Settings"];
                    if (root is object)
                    {
                        paintSettingsNode = root["LanneTecPaintSettings"];
                        if (paintSettingsNode is null)
                            paintSettingsNode = root.AppendChild(doc.CreateElement("LanneTecPaintSettings"));
                    }
                }
                else
                {
                    // With no settings file, an empty in-memory document with the same structure
                    // is built. The tool lookup below then finds nothing, and no control is
                    // changed.
                    var root = doc.AppendChild(doc.CreateElement("ValvoTra_Settings"));
                    paintSettingsNode = root.AppendChild(doc.CreateElement("LanneTecPaintSettings"));
                }

                // Tool elements are looked up by the enum's name, so a tool such as Line reads
                // from an element named "Line". That is the same name SavePaintingToolSettings
                // writes.
                var currentNode = paintSettingsNode[tool.ToString()];
                System.Xml.XmlNode child;
                if (currentNode is object)
                {
                    switch (tool)
                    {
                        case LanneTecPaint.PaintItem.Pen:
                        case LanneTecPaint.PaintItem.Line:
                        case LanneTecPaint.PaintItem.Rubber:
                            {
                                // For Pen, Line and Rubber, the width is parsed as a byte, so text
                                // such as "300" or "abc" fails TryParse and the control keeps its
                                // current width.
                                child = currentNode["LineWidth"];
                                if (child is object)
                                {
                                    byte cSize;
                                    if (byte.TryParse(child.InnerText, out cSize))
                                        nudLineWidth.Value = cSize;
                                }

                                break;
                            }
                        case LanneTecPaint.PaintItem.Rectangle:
                        case LanneTecPaint.PaintItem.Ellipse:
                        case LanneTecPaint.PaintItem.Polygon:
                            {
                                child = currentNode["LineWidth"];
                                if (child is object)
                                {
                                    byte lineWidth;
                                    if (byte.TryParse(child.InnerText, out lineWidth))
                                        nudLineWidth.Value = lineWidth;
                                }

                                // Paint mode and gradient are stored as enum names and compared
                                // case-sensitively. An unknown or differently cased name checks
                                // none of the radio buttons and leaves the current choice.
                                child = currentNode["PaintMode"];
                                if (child is object)
                                {
                                    string paintMode = child.InnerText;
                                    if (Operators.CompareString(paintMode, LanneTecPaint.PaintMode.BorderOnly.ToString(), false) == 0)
                                        rdbBorder.Checked = true;
                                    else if (Operators.CompareString(paintMode, LanneTecPaint.PaintMode.BorderWithFilling.ToString(), false) == 0)
                                        rdbBorderFilling.Checked = true;
                                    else if (Operators.CompareString(paintMode, LanneTecPaint.PaintMode.FullFill.ToString(), false) == 0)
                                        rdbFilling.Checked = true;
                                }

                                child = currentNode["Gradient"];
                                if (child is object)
                                {
                                    string gradientMode = child.InnerText;
                                    if (Operators.CompareString(gradientMode, LanneTecPaint.ColorGradient.None.ToString(), false) == 0)
                                        rdbGradientNone.Checked = true;
                                    else if (Operators.CompareString(gradientMode, LanneTecPaint.ColorGradient.Horizontal.ToString(), false) == 0)
                                        rdbGradientHorizontal.Checked = true;
                                    else if (Operators.CompareString(gradientMode, LanneTecPaint.ColorGradient.Vertical.ToString(), false) == 0)
                                        rdbGradientVertical.Checked = true;
                                    else if (Operators.CompareString(gradientMode, LanneTecPaint.ColorGradient.DiagonalForward.ToString(), false) == 0)
                                        rdbGradientDiagonal1.Checked = true;
                                    else if (Operators.CompareString(gradientMode, LanneTecPaint.ColorGradient.DiagonalBackward.ToString(), false) == 0)
                                        rdbGradientDiagonal2.Checked = true;
                                }

                                // FillEffect and ImageTexture hold the combo-box indexes saved by
                                // SavePaintingToolSettings. A negative value such as -1, written
                                // when nothing was selected, fails the lower bound and leaves the
                                // selection unchanged.
                                child = currentNode["FillEffect"];
                                if (child is object)
                                {
                                    int fillEffect;
                                    if (int.TryParse(child.InnerText, out fillEffect))
                                    {
                                        if (fillEffect >= 0 && fillEffect <= cmbTexture.Items.Count)
                                            cmbTexture.SelectedIndex = fillEffect;
                                    }
                                }

                                child = currentNode["ImageTexture"];
                                if (child is object)
                                {
                                    int textureIndex;
                                    if (int.TryParse(child.InnerText, out textureIndex))
                                    {
                                        if (textureIndex >= 0 && textureIndex <= cmbTexture.Items.Count)
                                            cmbImageTexture.SelectedIndex = textureIndex;
                                    }
                                }

                                break;
                            }
                        case LanneTecPaint.PaintItem.Bucket:
                        case LanneTecPaint.PaintItem.ReplaceColor:
                            {
                                child = currentNode["FillEffect"];
                                if (child is object)
                                {
                                    int fillEffect;
                                    if (int.TryParse(child.InnerText, out fillEffect))
                                    {
                                        if (fillEffect >= 0 && fillEffect <= cmbTexture.Items.Count)
                                            cmbTexture.SelectedIndex = fillEffect;
                                    }
                                }

                                child = currentNode["ImageTexture"];
                                if (child is object)
                                {
                                    int textureIndex;
                                    if (int.TryParse(child.InnerText, out textureIndex))
                                    {
                                        if (textureIndex >= 0 && textureIndex <= cmbTexture.Items.Count)
                                            cmbImageTexture.SelectedIndex = textureIndex;
                                    }
                                }

                                break;
                            }
                        case LanneTecPaint.PaintItem.Pipette:
                            {
                                break;
                            }
                        case LanneTecPaint.PaintItem.RectangleSelect:
                            {
                                break;
                            }
                        case LanneTecPaint.PaintItem.FreeHandSelect:
                            {
                                break;
                            }
                        case LanneTecPaint.PaintItem.Text:
                            {
                                // For Text the same LineWidth element holds the font size, which
                                // is parsed as an int because sizes up to 288 do not fit in a
                                // byte. It is applied only inside the control's current range.
                                // SetTextMode(true) must therefore run first: with the paint range
                                // of 1 to 10 still active, a stored 24 would be ignored.
                                child = currentNode["LineWidth"];
                                if (child is object)
                                {
                                    int fontSize;
                                    if (int.TryParse(child.InnerText, out fontSize))
                                    {
                                        if (fontSize >= nudLineWidth.Minimum && fontSize <= nudLineWidth.Maximum)
                                            nudLineWidth.Value = fontSize;
                                    }
                                }

                                child = currentNode["Gradient"];
                                if (child is object)
                                {
                                    string gradientMode = child.InnerText;
                                    if (Operators.CompareString(gradientMode, LanneTecPaint.ColorGradient.None.ToString(), false) == 0)
                                        rdbGradientNone.Checked = true;
                                    else if (Operators.CompareString(gradientMode, LanneTecPaint.ColorGradient.Horizontal.ToString(), false) == 0)
                                        rdbGradientHorizontal.Checked = true;
                                    else if (Operators.CompareString(gradientMode, LanneTecPaint.ColorGradient.Vertical.ToString(), false) == 0)
                                        rdbGradientVertical.Checked = true;
                                    else if (Operators.CompareString(gradientMode, LanneTecPaint.ColorGradient.DiagonalForward.ToString(), false) == 0)
                                        rdbGradientDiagonal1.Checked = true;
                                    else if (Operators.CompareString(gradientMode, LanneTecPaint.ColorGradient.DiagonalBackward.ToString(), false) == 0)
                                        rdbGradientDiagonal2.Checked = true;
                                }

                                // The font is matched by its exact name in the list. A name that
                                // is not in the list gives IndexOf -1, which clears the combo
                                // box's selection.
                                child = currentNode["Font"];
                                if (child is object)
                                    cmbFont.SelectedIndex = cmbFont.Items.IndexOf(child.InnerText);

                                // Bold
                                child = currentNode["Bold"];
                                // Flags are stored as byte numbers and any non-zero value counts
                                // as true. This matches the saved values 0 and 255.
                                if (child is object)
                                {
                                    byte isTrue;
                                    if (byte.TryParse(child.InnerText, out isTrue))
                                        chkBold.Checked = isTrue != 0;
                                }

                                // Italic
                                child = currentNode["Italic"];
                                if (child is object)
                                {
                                    byte isTrue;
                                    if (byte.TryParse(child.InnerText, out isTrue))
                                        chkItalic.Checked = isTrue != 0;
                                }

                                // Underlined
                                child = currentNode["Underlined"];
                                if (child is object)
                                {
                                    byte isTrue;
                                    if (byte.TryParse(child.InnerText, out isTrue))
                                        chkUnderlined.Checked = isTrue != 0;
                                }

                                // DropShadow
                                child = currentNode["DropShadow"];
                                if (child is object)
                                {
                                    byte isTrue;
                                    if (byte.TryParse(child.InnerText, out isTrue))
                                        chkDropShadow.Checked = isTrue != 0;
                                }

                                child = currentNode["FillEffect"];
                                if (child is object)
                                {
                                    int fillEffect;
                                    if (int.TryParse(child.InnerText, out fillEffect))
                                    {
                                        if (fillEffect >= 0 && fillEffect <= cmbTexture.Items.Count)
                                            cmbTexture.SelectedIndex = fillEffect;
                                    }
                                }

                                child = currentNode["ImageTexture"];
                                if (child is object)
                                {
                                    int textureIndex;
                                    if (int.TryParse(child.InnerText, out textureIndex))
                                    {
                                        if (textureIndex >= 0 && textureIndex <= cmbTexture.Items.Count)
                                            cmbImageTexture.SelectedIndex = textureIndex;
                                    }
                                }

                                break;
                            }
                        case LanneTecPaint.PaintItem.ImageImport:
                            {
                                // Image-import settings sit one level deeper, in an ImageImport
                                // element inside the tool element, and set fields instead of
                                // controls.
                                child = currentNode["ImageImport"];
                                if (child is object)
                                {
                                    var importNode = child["ImportPath"];
                                    if (importNode is object)
                                        _imgImportPath = importNode.InnerText;
                                    importNode = child["AdjustSelection"];
                                    if (importNode is object)
                                    {
                                        byte isTrue;
                                        if (byte.TryParse(importNode.InnerText, out isTrue))
                                            _imgImportAdjustSelection = isTrue != 0;
                                    }

                                    importNode = child["KeepAspectRatio"];
                                    if (importNode is object)
                                    {
                                        byte isTrue;
                                        if (byte.TryParse(importNode.InnerText, out isTrue))
                                            _imgImportKeepAspectRatio = isTrue != 0;
                                    }

                                    importNode = child["WidthHeight"];
                                    if (importNode is object)
                                    {
                                        byte isTrue;
                                        if (byte.TryParse(importNode.InnerText, out isTrue))
                                            _imgimportWidthHeight = isTrue != 0;
                                    }
                                }

                                break;
                            }
                    }
                }
            }
            catch (Exception ex)
            {
                ProjectData.SetProjectError(ex);
                var exToLog = ex;
                GlobalFile.WriteToErrorLog(exToLog.ToString());
                ProjectData.ClearProjectError();
            }
        }

        /// <summary>
        /// Writes the current control values for one tool into VSettings.xml, using the same
        /// element layout LoadPaintingToolSettings reads. Missing elements are created, existing
        /// ones are overwritten, and settings of other tools already in the file are kept because
        /// the whole document is loaded and saved back. Tools with an empty case still get an empty
        /// element. Errors are only logged.
        /// </summary>
        private void SavePaintingToolSettings(LanneTecPaint.PaintItem tool)
        {
            try
            {
                string file = System.IO.Path.Combine(GlobalFile.SysPath, "VSettings.xml");
                var doc = new System.Xml.XmlDocument();
                System.Xml.XmlNode paintSettingsNode = null;
                if (System.IO.File.Exists(file))
                {
                    doc.Load(file);
                    var root = doc["ValvoTra_Settings"];
                    if (root is object)
                    {
                        paintSettingsNode = root["LanneTecPaintSettings"];
                        if (paintSettingsNode is null)
                            paintSettingsNode = root.AppendChild(doc.CreateElement("LanneTecPaintSettings"));
                    }
                }
                else
                {
                    var root = doc.AppendChild(doc.CreateElement("ValvoTra_Settings"));
                    paintSettingsNode = root.AppendChild(doc.CreateElement("LanneTecPaintSettings"));
                }

                // The tool element is named after the enum value and created on first save, so
                // each tool keeps its own LineWidth, Gradient and other values.
                System.Xml.XmlNode currentNode = paintSettingsNode[tool.ToString()];
                if (currentNode is null)
                    currentNode = paintSettingsNode.AppendChild(doc.CreateElement(tool.ToString()));
                System.Xml.XmlNode child;
                switch (tool)
                {
                    case LanneTecPaint.PaintItem.Pen:
                    case LanneTecPaint.PaintItem.Line:
                    case LanneTecPaint.PaintItem.Rubber:
                        {
                            child = currentNode["LineWidth"];
                            if (child is null)
                                child = currentNode.AppendChild(doc.CreateElement("LineWidth"));
                            // The decimal value is written as text such as "3". The loader reads
                            // it back as a byte for drawing tools and as an int for Text.
                            child.InnerText = nudLineWidth.Value.ToString();
                            break;
                        }
                    case LanneTecPaint.PaintItem.Rectangle:
                    case LanneTecPaint.PaintItem.Ellipse:
                    case LanneTecPaint.PaintItem.Polygon:
                        {
                            child = currentNode["LineWidth"];
                            if (child is null)
                                child = currentNode.AppendChild(doc.CreateElement("LineWidth"));
                            child.InnerText = nudLineWidth.Value.ToString();

                            // Paint Mode
                            child = currentNode["PaintMode"];
                            if (child is null)
                                child = currentNode.AppendChild(doc.CreateElement("PaintMode"));
                            // If no paint-mode radio button is checked, the element is created but
                            // its text is left as it was, which is empty for a new element. The
                            // gradient chains below behave the same way.
                            bool reTrue = true;
                            if (reTrue == rdbBorder.Checked)
                                child.InnerText = LanneTecPaint.PaintMode.BorderOnly.ToString();
                            else if (reTrue == rdbBorderFilling.Checked)
                                child.InnerText = LanneTecPaint.PaintMode.BorderWithFilling.ToString();
                            else if (reTrue == rdbFilling.Checked)
                                child.InnerText = LanneTecPaint.PaintMode.FullFill.ToString();

                            // Gradient
                            child = currentNode["Gradient"];
                            if (child is null)
                                child = currentNode.AppendChild(doc.CreateElement("Gradient"));
                            bool reTrue1 = true;
                            if (reTrue1 == rdbGradientNone.Checked)
                                child.InnerText = LanneTecPaint.ColorGradient.None.ToString();
                            else if (reTrue1 == rdbGradientHorizontal.Checked)
                                child.InnerText = LanneTecPaint.ColorGradient.Horizontal.ToString();
                            else if (reTrue1 == rdbGradientVertical.Checked)
                                child.InnerText = LanneTecPaint.ColorGradient.Vertical.ToString();
                            else if (reTrue1 == rdbGradientDiagonal1.Checked)
                                child.InnerText = LanneTecPaint.ColorGradient.DiagonalForward.ToString();
                            else if (reTrue1 == rdbGradientDiagonal2.Checked)
                                child.InnerText = LanneTecPaint.ColorGradient.DiagonalBackward.ToString();

                            // FillEffect
                            child = currentNode["FillEffect"];
                            if (child is null)
                                child = currentNode.AppendChild(doc.CreateElement("FillEffect"));
                            child.InnerText = cmbTexture.SelectedIndex.ToString();

                            // ImageTexture
                            child = currentNode["ImageTexture"];
                            if (child is null)
                                child = currentNode.AppendChild(doc.CreateElement("ImageTexture"));
                            child.InnerText = cmbImageTexture.SelectedIndex.ToString();
                            break;
                        }
                    case LanneTecPaint.PaintItem.Bucket:
                    case LanneTecPaint.PaintItem.ReplaceColor:
                        {
                            // FillEffect
                            child = currentNode["FillEffect"];
                            if (child is null)
                                child = currentNode.AppendChild(doc.CreateElement("FillEffect"));
                            child.InnerText = cmbTexture.SelectedIndex.ToString();

                            // ImageTexture
                            child = currentNode["ImageTexture"];
                            if (child is null)
                                child = currentNode.AppendChild(doc.CreateElement("ImageTexture"));
                            child.InnerText = cmbImageTexture.SelectedIndex.ToString();
                            break;
                        }
                    case LanneTecPaint.PaintItem.Pipette:
                        {
                            break;
                        }

                    case LanneTecPaint.PaintItem.RectangleSelect:
                        {
                            break;
                        }

                    case LanneTecPaint.PaintItem.FreeHandSelect:
                        {
                            break;
                        }
                    case LanneTecPaint.PaintItem.Text:
                        {
                            child = currentNode["LineWidth"];
                            if (child is null)
                                child = currentNode.AppendChild(doc.CreateElement("LineWidth"));
                            child.InnerText = nudLineWidth.Value.ToString();

                            // Gradient
                            child = currentNode["Gradient"];
                            if (child is null)
                                child = currentNode.AppendChild(doc.CreateElement("Gradient"));
                            bool reTrue3 = true;
                            if (reTrue3 == rdbGradientNone.Checked)
                                child.InnerText = LanneTecPaint.ColorGradient.None.ToString();
                            else if (reTrue3 == rdbGradientHorizontal.Checked)
                                child.InnerText = LanneTecPaint.ColorGradient.Horizontal.ToString();
                            else if (reTrue3 == rdbGradientVertical.Checked)
                                child.InnerText = LanneTecPaint.ColorGradient.Vertical.ToString();
                            else if (reTrue3 == rdbGradientDiagonal1.Checked)
                                child.InnerText = LanneTecPaint.ColorGradient.DiagonalForward.ToString();
                            else if (reTrue3 == rdbGradientDiagonal2.Checked)
                                child.InnerText = LanneTecPaint.ColorGradient.DiagonalBackward.ToString();

                            child = currentNode["Font"];
                            if (child is null)
                                child = currentNode.AppendChild(doc.CreateElement("Font"));
                            // The font is stored by its display name, and the loader looks it up
                            // again with IndexOf on the same list.
                            child.InnerText = cmbFont.SelectedItem.ToString();

                            // Bold
                            child = currentNode["Bold"];
                            if (child is null)
                                child = currentNode.AppendChild(doc.CreateElement("Bold"));
                            // Negating 1 and casting to byte in the default unchecked context
                            // gives 255, so a checked box is saved as "255" and an unchecked one
                            // as "0". The loader treats any non-zero byte as true, so the value
                            // reads back correctly. The same encoding is used for the other flags.
                            child.InnerText = Conversions.ToString((byte)-(chkBold.Checked ? 1 : 0));

                            // Italic
                            child = currentNode["Italic"];
                            if (child is null)
                                child = currentNode.AppendChild(doc.CreateElement("Italic"));
                            child.InnerText = Conversions.ToString((byte)-(chkItalic.Checked ? 1 : 0));

                            // Underlined
                            child = currentNode["Underlined"];
                            if (child is null)
                                child = currentNode.AppendChild(doc.CreateElement("Underlined"));
                            child.InnerText = Conversions.ToString((byte)-(chkUnderlined.Checked ? 1 : 0));

                            // DropShadow
                            child = currentNode["DropShadow"];
                            if (child is null)
                                child = currentNode.AppendChild(doc.CreateElement("DropShadow"));
                            child.InnerText = Conversions.ToString((byte)-(chkDropShadow.Checked ? 1 : 0));

                            // FillEffect
                            child = currentNode["FillEffect"];
                            if (child is null)
                                child = currentNode.AppendChild(doc.CreateElement("FillEffect"));
                            child.InnerText = cmbTexture.SelectedIndex.ToString();

                            // ImageTexture
                            child = currentNode["ImageTexture"];
                            if (child is null)
                                child = currentNode.AppendChild(doc.CreateElement("ImageTexture"));
                            child.InnerText = cmbImageTexture.SelectedIndex.ToString();
                            break;
                        }
                    case LanneTecPaint.PaintItem.ImageImport:
                        {
                            // Import options are grouped in a nested ImageImport element, which
                            // matches the extra level the loader expects.
                            child = currentNode["ImageImport"];
                            if (child is null)
                                child = currentNode.AppendChild(doc.CreateElement("ImageImport"));

                            // ImportPath
                            System.Xml.XmlNode importNode = child["ImportPath"];
                            if (importNode is null)
                                importNode = child.AppendChild(doc.CreateElement("ImportPath"));
                            // The import path is written as is. Once the file is saved, a null
                            // path ends up as an empty element.
                            importNode.InnerText = _imgImportPath;

                            // AdjustSelection
                            importNode = child["AdjustSelection"];
                            if (importNode is null)
                                importNode = child.AppendChild(doc.CreateElement("AdjustSelection"));
                            importNode.InnerText = Conversions.ToString((byte)-(_imgImportAdjustSelection ? 1 : 0));

                            // KeepAspectRatio
                            importNode = child["KeepAspectRatio"];
                            if (importNode is null)
                                importNode = child.AppendChild(doc.CreateElement("KeepAspectRatio"));
                            importNode.InnerText = Conversions.ToString((byte)-(_imgImportKeepAspectRatio ? 1 : 0));

                            // WidthHeight
                            importNode = child["WidthHeight"];
                            if (importNode is null)
                                importNode = child.AppendChild(doc.CreateElement("WidthHeight"));
                            importNode.InnerText = Conversions.ToString((byte)-(_imgimportWidthHeight ? 1 : 0));
                            break;
                        }
                }

                // The whole document is saved, creating the file and its full structure on the
                // first call when no settings file existed.
                doc.Save(file);
            }
            catch (Exception ex)
            {
                ProjectData.SetProjectError(ex);
                var exToLog = ex;
                GlobalFile.WriteToErrorLog(exToLog.ToString());
                ProjectData.ClearProjectError();
            }
        }

        /// <summary>
        /// turn off Textmode
        /// </summary>
        public void EndTextMode(bool DrawText)
        {
            // If the text control is present, its text is drawn into the image only when DrawText
            // is true, and the control is then taken off the panel and released. The symbol is
            // marked as changed even when the text is thrown away.
            if (_vtb is object)
            {
                if (DrawText)
                    _vtb.DrawTextToImage();
                pnlSymbol.Controls.Remove(_vtb);
                _vtb = null;
                _changeFlag = true;
            }

            // Font handlers are removed even when no text control was present, so calling this
            // twice still ends in the same state.
            RemoveFontHandlers();
        }

        /// <summary>
        /// method to toggle between text mode and paint mode
        /// </summary>
        private void SetTextMode(bool active)
        {
            // Sets the line-width control's range and caption for the current mode: 1 to 10 as a
            // line width for painting, or 8 to 288 as a font size for text. NumericUpDown moves a
            // value outside the new range to the nearest limit, so a width of 3 becomes 8 when
            // text mode starts, and a font size of 24 becomes 10 when it ends.
            bool reTrue = true;

            // turn off text mode
            if (active == false)
            {
                nudLineWidth.Minimum = 1m;
                nudLineWidth.Maximum = 10m;
                // The caption comes from the language resources, so it follows the selected
                // interface language.
                grpPenSize.Text = GlobalFile.Language.GetString("*frmPaint_grpLineWidth");
            }
            else if (active == reTrue)
            {
                nudLineWidth.Minimum = 8m;
                nudLineWidth.Maximum = 288m;
                grpPenSize.Text = GlobalFile.Language.GetString("*frmPaint_FontSize");
            }
        }
    }
}
