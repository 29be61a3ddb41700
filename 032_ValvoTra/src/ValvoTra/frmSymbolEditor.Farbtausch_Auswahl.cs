/*
 * Replaces every pixel that has the colour found at a clicked point with a new colour, gradient,
 * hatch pattern or tiled image texture. It also handles a floating selection on the symbol panel:
 * pasting it from the clipboard, dragging it within the drawing area and mirroring it. The three
 * patterned exchanges share one path: paint the pattern over a full-size layer, then copy from
 * that layer only the pixels whose colour matches the clicked one. Errors in the exchanges are
 * logged and shown, and each method sets _changeFlag under its own conditions. The selection is a
 * PictureBox added to pnlSymbol with its mouse handlers wired on paste. _FirstSelectionMove
 * decides whether UpdateSelection fills the selection's original area with the secondary colour,
 * and both paste and mirror clear it.
 */
using System;
using System.Windows.Forms;
using System.Drawing;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;

namespace ValvoTra
{
    public partial class frmSymbolEditor

    {

        #region "Background Color Pixel"

        /// <summary>
        /// This is a global colour replace, not a flood fill. The colour at pt is read once, and
        /// every pixel anywhere in the image with exactly that colour is overwritten. A null image
        /// does nothing and leaves _changeFlag untouched.
        /// </summary>
        private void ExchangeColor(Image img, Point pt, System.Drawing.Color newColor)
        {
            if (img != null)
            {
                // The cast does not copy, so bitmap1 is the caller's own image and its pixels
                // change in place even though img is passed by value. The reassignment of img
                // below only changes the local parameter.
                Bitmap bitmap1 = (Bitmap)img;

                FastBitmap srcFBitmap1 = new FastBitmap(ref bitmap1);
                img = bitmap1;
                try
                {
                    // fastbitmap version
                    System.Drawing.Color c = srcFBitmap1.GetPixel(pt.X, pt.Y);
                    // Scans columns, then rows, over the whole bitmap. A 100 x 50 image takes
                    // 5,000 comparisons, each against the colour sampled at pt before any pixel
                    // was changed.
                    for (int i = 0; i <= srcFBitmap1.Width - 1; i++)
                    {
                        for (int j = 0; j <= srcFBitmap1.Height - 1; j++)
                        {
                            if (srcFBitmap1.GetPixel(i, j) == c)
                            {
                                // The arguments are passed in order (A, R, G, B), so newColor
                                // (255, 10, 20, 30) is written as (255, 10, 20,
                                // 30).
                                System.Drawing.Color col = System.Drawing.Color.FromArgb(newColor.A, newColor.R, newColor.G, newColor.B);
                                srcFBitmap1.SetPixel(i, j, col);
                            }
                        }
                    }
                }
                catch (Exception ex)
                {
                    // The error is logged and shown to the user but not rethrown, so the caller
                    // carries on as if the call finished.
                    GlobalFile.WriteToErrorLog(ex.ToString());
                    Interaction.MsgBox(ex.ToString(), MsgBoxStyle.OkOnly);
                }
                finally
                {
                    // The finally block runs after a failure too, so Unlock and UpdateImage are
                    // always called; pixels replaced before an exception stay replaced.
                    srcFBitmap1.Unlock();
                    srcFBitmap1.UpdateImage();
                    srcFBitmap1 = null;
                }
                // This sits outside the try block, so it is set after a caught error as well; only
                // a null image skips it.
                _changeFlag = true;
            }
        }

        /// <summary>
        /// Replaces the pixels matching the colour at pt with the pixel at the same position in a
        /// full-size fill layer, so the matching area shows its slice of the gradient rather than
        /// one flat colour. The result reaches the caller as a new Bitmap through ref; the caller's
        /// old Image object is not written to.
        /// </summary>
        private void ExchangeColorByGradient(ref Image img, Point pt, System.Drawing.Color col1, System.Drawing.Color col2, LanneTecPaint.ColorGradient cg)
        {
            try
            {
                if (img != null)
                {
                    // bitmap1 becomes the fill layer. Copying img gives it the right size, and the
                    // brush below then paints over all of it.
                    Bitmap bitmap1 = new Bitmap(img);
                    Rectangle rect = new Rectangle(0, 0, img.Width, img.Height);
                    System.Drawing.Brush brushGradient = null;
                    // col1 is the start colour and col2 the end colour across the whole image
                    // rectangle. With Horizontal on a 100 px wide image, column 0 gets col1,
                    // column 50 about their midpoint and the last columns nearly col2. None paints
                    // col1 alone, so that case is a plain colour replace.
                    switch (cg)
                    {
                        case LanneTecPaint.ColorGradient.None:
                            brushGradient = new System.Drawing.SolidBrush(col1);
                            break;
                        case LanneTecPaint.ColorGradient.Horizontal:
                            brushGradient = new System.Drawing.Drawing2D.LinearGradientBrush(rect, col1, col2, System.Drawing.Drawing2D.LinearGradientMode.Horizontal);
                            break;
                        case LanneTecPaint.ColorGradient.Vertical:
                            brushGradient = new System.Drawing.Drawing2D.LinearGradientBrush(rect, col1, col2, System.Drawing.Drawing2D.LinearGradientMode.Vertical);
                            break;
                        case LanneTecPaint.ColorGradient.DiagonalForward:
                            brushGradient = new System.Drawing.Drawing2D.LinearGradientBrush(rect, col1, col2, System.Drawing.Drawing2D.LinearGradientMode.ForwardDiagonal);
                            break;
                        case LanneTecPaint.ColorGradient.DiagonalBackward:
                            brushGradient = new System.Drawing.Drawing2D.LinearGradientBrush(rect, col1, col2, System.Drawing.Drawing2D.LinearGradientMode.BackwardDiagonal);
                            break;
                    }
                    // A ColorGradient value with no case leaves the brush null, so the fill layer
                    // stays an unchanged copy of img. Every matching pixel is then replaced by
                    // itself, and the image looks the same while _changeFlag is still set.
                    if ((brushGradient != null))
                    {
                        System.Drawing.Graphics gGr = System.Drawing.Graphics.FromImage(bitmap1);
                        gGr.FillRectangle(brushGradient, 0, 0, img.Width, img.Height);
                        gGr.Dispose();
                        brushGradient.Dispose();
                        gGr = null;
                        brushGradient = null;
                    }
                    // bitmap2 is a second, unpainted copy of the original and becomes the result;
                    // the colour to match is sampled from it, never from the fill layer.
                    Bitmap bitmap2 = new Bitmap(img);
                    FastBitmap srcFBitmap2 = new FastBitmap(ref bitmap1);
                    FastBitmap dstFBitmap2 = new FastBitmap(ref bitmap2);
                    // fastbitmap version
                    System.Drawing.Color c2 = dstFBitmap2.GetPixel(pt.X, pt.Y);
                    for (int i = 0; i <= img.Width - 1; i++)
                    {
                        for (int j = 0; j <= img.Height - 1; j++)
                        {
                            if (dstFBitmap2.GetPixel(i, j) == c2)
                            {
                                // Only matching pixels take the fill layer's value; every other
                                // pixel keeps its original colour.
                                dstFBitmap2.SetPixel(i, j, srcFBitmap2.GetPixel(i, j));
                            }
                        }
                    }
                    // Only the destination gets UpdateImage because it is the only FastBitmap
                    // written to. The source is just unlocked before bitmap1 is disposed.
                    srcFBitmap2.Unlock();
                    srcFBitmap2 = null;
                    dstFBitmap2.UpdateImage();
                    dstFBitmap2.Unlock();
                    bitmap1.Dispose();
                    bitmap1 = null;
                    img = new Bitmap(bitmap2);
                }
            }
            catch (Exception ex)
            {
                GlobalFile.WriteToErrorLog(ex.ToString());
                Interaction.MsgBox(ex.ToString(), MsgBoxStyle.OkOnly);
            }
            // This is outside both the try and the null check, so it is set for a null image and
            // after a caught exception too.
            _changeFlag = true;
        }

        /// <summary>
        /// Uses the same layer-and-match scheme as the gradient version, with a HatchBrush as the
        /// layer: hatch picks the pattern, col1 is its line colour and col2 its background.
        /// Matching pixels take the pattern as it falls at their own position, so separate matching
        /// areas show one continuous, aligned pattern.
        /// </summary>
        private void ExchangeColorByTexture(ref Image img, Point pt, System.Drawing.Color col1, System.Drawing.Color col2, System.Drawing.Drawing2D.HatchStyle hatch)
        {
            try
            {
                if (img != null)
                {
                    Bitmap bitmap1 = new Bitmap(img);
                    System.Drawing.Drawing2D.HatchBrush hatchtexture = new System.Drawing.Drawing2D.HatchBrush(hatch, col1, col2);
                    if ((hatchtexture != null))
                    {
                        System.Drawing.Graphics gGr = System.Drawing.Graphics.FromImage(bitmap1);
                        gGr.FillRectangle(hatchtexture, 0, 0, img.Width, img.Height);
                        gGr.Dispose();
                        hatchtexture.Dispose();
                        gGr = null;
                        hatchtexture = null;
                    }
                    // bitmap2 is the unpainted original; the clicked colour is sampled from it at
                    // pt before any pixel changes.
                    Bitmap bitmap2 = new Bitmap(img);
                    FastBitmap srcFBitmap2 = new FastBitmap(ref bitmap1);
                    FastBitmap dstFBitmap2 = new FastBitmap(ref bitmap2);
                    System.Drawing.Color c2 = dstFBitmap2.GetPixel(pt.X, pt.Y);
                    for (int i = 0; i <= img.Width - 1; i++)
                    {
                        for (int j = 0; j <= img.Height - 1; j++)
                        {
                            if (dstFBitmap2.GetPixel(i, j) == c2)
                            {
                                dstFBitmap2.SetPixel(i, j, srcFBitmap2.GetPixel(i, j));
                            }
                        }
                    }
                    // As in the gradient version, only the written destination gets UpdateImage.
                    srcFBitmap2.Unlock();
                    srcFBitmap2 = null;
                    dstFBitmap2.UpdateImage();
                    dstFBitmap2.Unlock();
                    bitmap1.Dispose();
                    bitmap1 = null;
                    // The caller's reference is replaced by a copy of the result.
                    img = new Bitmap(bitmap2);
                }
            }
            catch (Exception ex)
            {
                GlobalFile.WriteToErrorLog(ex.ToString());
                Interaction.MsgBox(ex.ToString(), MsgBoxStyle.OkOnly);
            }
            // Set even when img is null or an exception was caught.
            _changeFlag = true;
        }

        /// <summary>
        /// Fills the matching area from an image file picked by textureindex from _ImageTextures.
        /// TextureBrush tiles its image by default, so a 16 x 16 texture on a 100 x 50 symbol
        /// repeats from the top-left corner across the layer.
        /// </summary>
        private void ExchangeColorByImageTexture(ref Image img, Point pt, System.Drawing.Color col1, System.Drawing.Color col2, int textureindex)
        {
            try
            {
                if (img != null)
                {
                    // The index must lie in 0..Count-1 and the file must exist; with three
                    // textures, -1 or 3 fails. On failure the method returns before _changeFlag is
                    // set, unlike a null image, which still reaches it.
                    if (((textureindex >= 0)) && ((textureindex <= _ImageTextures.Count - 1)) && ((System.IO.File.Exists(_ImageTextures[textureindex]))))
                    {
                        // Unlike the other two patterned versions, this layer starts as a new
                        // blank bitmap of img's size rather than a copy, because the tiled texture
                        // covers every pixel of it.
                        Bitmap bitmap1 = new Bitmap(img.Width, img.Height);
                        // The second argument asks GDI+ to apply any colour management embedded in
                        // the file.
                        System.Drawing.Image imagetexture = System.Drawing.Image.FromFile(_ImageTextures[textureindex], true);
                        System.Drawing.TextureBrush ibTexture = new System.Drawing.TextureBrush(imagetexture);
                        if ((ibTexture != null))
                        {
                            System.Drawing.Graphics gGr = System.Drawing.Graphics.FromImage(bitmap1);
                            gGr.FillRectangle(ibTexture, 0, 0, img.Width, img.Height);
                            gGr.Dispose();
                            ibTexture.Dispose();
                            gGr = null;
                            ibTexture = null;
                        }
                        Bitmap bitmap2 = new Bitmap(img);
                        FastBitmap srcFBitmap2 = new FastBitmap(ref bitmap1);
                        FastBitmap dstFBitmap2 = new FastBitmap(ref bitmap2);
                        // The colour to match comes from the unpainted copy of the original at pt.
                        System.Drawing.Color c2 = dstFBitmap2.GetPixel(pt.X, pt.Y);
                        for (int i = 0; i <= img.Width - 1; i++)
                        {
                            for (int j = 0; j <= img.Height - 1; j++)
                            {
                                if (dstFBitmap2.GetPixel(i, j) == c2)
                                {
                                    dstFBitmap2.SetPixel(i, j, srcFBitmap2.GetPixel(i, j));
                                }
                            }
                        }
                        srcFBitmap2.Unlock();
                        srcFBitmap2 = null;
                        dstFBitmap2.UpdateImage();
                        dstFBitmap2.Unlock();
                        bitmap1.Dispose();
                        bitmap1 = null;
                        // The caller receives a new Image object through ref.
                        img = new Bitmap(bitmap2);
                    }
                    else
                    {
                        return;
                    }
                }
            }
            catch (Exception ex)
            {
                GlobalFile.WriteToErrorLog(ex.ToString());
                Interaction.MsgBox(ex.ToString(), MsgBoxStyle.OkOnly);
            }
            // Reached after a null image or a caught exception, but not after the early return for
            // a bad index or missing file.
            _changeFlag = true;
        }

        #endregion

        #region "Selection handling"

        /// <summary>
        /// Cached cursor shared by the selection handlers; it stays null for as long as no icon
        /// handle could be made.
        /// </summary>
        private Cursor _selectionHandCursor;

        // The hand cursor is made once from the icon handle and then reused.
        private Cursor GetSelectionHandCursor()
        {
            if (_selectionHandCursor == null)
            {
                IntPtr ptr = ValvoTra.My.Resources.Resources.Hand.GetHicon();
                // A zero handle leaves the cache null, so the next call tries again and the
                // callers fall back to the SizeAll cursor.
                if (ptr != IntPtr.Zero)
                    _selectionHandCursor = new Cursor(ptr);
            }
            return _selectionHandCursor;
        }

        private void SelectionMouseEnter(Object sender, EventArgs e)
        {
            // The cursor is set on pnlSymbol. The selection box sets none of its own here, and
            // Cursor is an ambient property, so the box shows its parent's cursor.
            Cursor handCursor = GetSelectionHandCursor();
            if (handCursor != null)
            {
                //set cursor to icon handle
                pnlSymbol.Cursor = handCursor;
            }
            else
            {
                pnlSymbol.Cursor = Cursors.SizeAll;
            }
        }
        /// <summary>
        /// Ends a drag: restores the cursor, clears _selectionMouseDown and turns tmrSelection back
        /// on. A right-button release opens SelectionMenu at the release point, given in the
        /// selection's own coordinates.
        /// </summary>
        private void SelectionMouseUp(Object sender, MouseEventArgs e)
        {
            Cursor handCursor = GetSelectionHandCursor();
            if (handCursor != null)
            {
                //set cursor to icon handle
                pnlSymbol.Cursor = handCursor;
            }
            else
            {
                pnlSymbol.Cursor = Cursors.SizeAll;
            }
            _selectionMouseDown = false;
            tmrSelection.Enabled = true;
            if (e.Button == MouseButtons.Right)
            {
                SelectionMenu.Show(_Selection, e.X, e.Y);
            }
        }
        /// <summary>
        /// Moves the selection only while the left button is held. The new control position is the
        /// screen cursor position plus _offset; adding the scroll offsets gives ptSelection in page
        /// coordinates, which is what gets clamped. When zoomed in (_zoomfactor above 1) the limit
        /// is the panel's size, otherwise the symbol's size.
        /// </summary>
        private void MoveSelection(Object sender, MouseEventArgs e)
        { 
            if (e.Button == MouseButtons.Left)
            {
                Point pt = new Point(0, 0);
                pt.X = Cursor.Position.X + _offset.X;
                pt.Y = Cursor.Position.Y + _offset.Y;

                // Position of Selection in Page-Area
                Point ptSelection = new Point(pt.X, pt.Y);
                ptSelection.X += pnlSymbol.HorizontalScroll.Value;
                ptSelection.Y += pnlSymbol.VerticalScroll.Value;
                // Each axis is handled the same way. In range, the box takes pt; past the start,
                // it goes to page 0 (Left = -scroll); past the end, its far edge is put on the
                // limit. Example, not zoomed: symbol width 100, selection width 30, scroll 0 and
                // ptSelection.X 80 give 80 + 30 > 100, so Left becomes 100 - 30 - 0 = 70.
                if (_zoomfactor > 1)
                {
                    // sender is only an object, so its Width, Height, Left and Top are read and
                    // written through late binding.
                    if (ptSelection.X >= 0 && ptSelection.X + Conversions.ToInteger(NewLateBinding.LateGet(sender, null, "Width", new object[] { }, null, null, null)) <= pnlSymbol.Width)
                    {
                        NewLateBinding.LateSet(sender, null, "Left", new object[] { pt.X }, null, null);
                    }
                    else if (ptSelection.X < 0)
                    {
                        NewLateBinding.LateSet(sender, null, "Left", new object[] { -pnlSymbol.HorizontalScroll.Value }, null, null);
                    }
                    else if (ptSelection.X + Conversions.ToInteger(NewLateBinding.LateGet(sender, null, "Width", new object[] { }, null, null, null)) > pnlSymbol.Width)
                    {
                        NewLateBinding.LateSet(sender, null, "Left", new object[] { pnlSymbol.Width - Conversions.ToInteger(NewLateBinding.LateGet(sender, null, "Width", new object[] { }, null, null, null)) - pnlSymbol.HorizontalScroll.Value }, null, null);
                    }
                    if (ptSelection.Y >= 0 && ptSelection.Y + Conversions.ToInteger(NewLateBinding.LateGet(sender, null, "Height", new object[] { }, null, null, null)) <= pnlSymbol.Height)
                    {
                        NewLateBinding.LateSet(sender, null, "Top", new object[] { pt.Y }, null, null);
                    }
                    else if (ptSelection.Y < 0)
                    {
                        NewLateBinding.LateSet(sender, null, "Top", new object[] { -pnlSymbol.VerticalScroll.Value }, null, null);
                    }
                    else if (ptSelection.Y + Conversions.ToInteger(NewLateBinding.LateGet(sender, null, "Height", new object[] { }, null, null, null)) > _pnlSymbol.Height)
                    {
                        NewLateBinding.LateSet(sender, null, "Top", new object[] { pnlSymbol.Height - Conversions.ToInteger(NewLateBinding.LateGet(sender, null, "Height", new object[] { }, null, null, null)) - pnlSymbol.VerticalScroll.Value }, null, null);
                    }
                }
                else
                {
                    // Nonzoomed
                    if (ptSelection.X >= 0 && ptSelection.X + Conversions.ToInteger(NewLateBinding.LateGet(sender, null, "Width", new object[] { }, null, null, null)) <= _symbol.Width)
                    {
                        NewLateBinding.LateSet(sender, null, "Left", new object[] { pt.X }, null, null);
                    }
                    else if (ptSelection.X < 0)
                    {
                        NewLateBinding.LateSet(sender, null, "Left", new object[] { -pnlSymbol.HorizontalScroll.Value }, null, null);
                    }
                    else if (ptSelection.X + Conversions.ToInteger(NewLateBinding.LateGet(sender, null, "Width", new object[] { }, null, null, null)) > _symbol.Width)
                    {
                        NewLateBinding.LateSet(sender, null, "Left", new object[] { _symbol.Width - Conversions.ToInteger(NewLateBinding.LateGet(sender, null, "Width", new object[] { }, null, null, null)) - pnlSymbol.HorizontalScroll.Value }, null, null);
                    }
                    // For a selection taller than the limit, the first test never passes. A
                    // negative Y pins the top at page 0; any other Y pins the bottom edge at the
                    // limit, which puts the top above page 0.
                    if (ptSelection.Y >= 0 && ptSelection.Y + Conversions.ToInteger(NewLateBinding.LateGet(sender, null, "Height", new object[] { }, null, null, null)) <= _symbol.Height)
                    {
                        NewLateBinding.LateSet(sender, null, "Top", new object[] { pt.Y }, null, null);
                    }
                    else if (ptSelection.Y < 0)
                    {
                        NewLateBinding.LateSet(sender, null, "Top", new object[] { -pnlSymbol.VerticalScroll.Value }, null, null);
                    }
                    else if (ptSelection.Y + Conversions.ToInteger(NewLateBinding.LateGet(sender, null, "Height", new object[] { }, null, null, null)) > _symbol.Height)
                    {
                        NewLateBinding.LateSet(sender, null, "Top", new object[] { _symbol.Height - Conversions.ToInteger(NewLateBinding.LateGet(sender, null, "Height", new object[] { }, null, null, null)) - pnlSymbol.VerticalScroll.Value }, null, null);
                    }
                }

                // Update Status Bar
                int dX = Conversions.ToInteger(Operators.SubtractObject(NewLateBinding.LateGet(sender, null, "left", new object[] { }, null, null, null), _SelectionX));
                int dY = Conversions.ToInteger(Operators.SubtractObject(NewLateBinding.LateGet(sender, null, "Top", new object[] { }, null, null, null), _SelectionY));
                // dX and dY are the selection's offset from _SelectionX and _SelectionY in control
                // coordinates, each shown with an explicit sign and zero shown as ±0. Example: dX
                // 5, dY -3, Left 40, Top 12 and no scrolling give "dX: +5, dY: -3 (40, 12)".
                lblCursor.Text = "dX: ";
                switch (dX)
                {
                    // A negative value already carries its minus sign from ToString, so nothing is
                    // added.
                    case int value when value < 0:
                        {
                            lblCursor.Text += dX.ToString();
                            break;
                        }

                    case 0:
                        {
                            lblCursor.Text += "±" + dX.ToString();
                            break;
                        }

                    case int value when value > 0:
                        {
                            lblCursor.Text += "+" + dX.ToString();
                            break;
                        }
                }

                lblCursor.Text += ", dY: ";
                switch (dY)
                {
                    case int value when value < 0:
                        {
                            lblCursor.Text += dY.ToString();
                            break;
                        }

                    case 0:
                        {
                            lblCursor.Text += "±" + dY.ToString();
                            break;
                        }

                    case int value when value > 0:
                        {
                            lblCursor.Text += "+" + dY.ToString();
                            break;
                        }
                }

                // The bracketed pair is the selection's top-left in page coordinates: its control
                // position plus the scroll offsets.
                lblCursor.Text += " (" + Operators.AddObject(NewLateBinding.LateGet(sender, null, "Left", new object[] { }, null, null, null), pnlSymbol.HorizontalScroll.Value).ToString() + ", " + Operators.AddObject(NewLateBinding.LateGet(sender, null, "Top", new object[] { }, null, null, null), pnlSymbol.VerticalScroll.Value).ToString() + ")";
            }
        }
        /// <summary>
        /// Copies first, then deletes, so the clipboard is filled from the selection before
        /// DeleteSelection acts on it.
        /// </summary>
        public void CutSelection()
        {
            CopySelectionToClipBoard();
            DeleteSelection();
        }
        /// <summary>
        /// Only raw image data on the clipboard is accepted. Without it the new box gets no image,
        /// _Selection is set back to null and nothing is added to the panel. Any exception shows a
        /// localized message and, unlike the colour exchanges, is not written to the error log.
        /// </summary>
        public void PasteSelectionFromClipboard(int x = 0, int y = 0)
        {
            try
            {
                // if a selection already exists, end it first
                if (_Selection != null)
                {
                    // The current selection is ended before _Selection is replaced by the new box.
                    EndSelectionMode(true);
                }
                _Selection = new PictureBox();

                // if clipboard contains raw image data
                if (Clipboard.ContainsImage())
                {
                    _Selection.Image = Clipboard.GetImage();
                }

                if (_Selection.Image != null)
                {
                    _Selection.BorderStyle = BorderStyle.None;
                    // StretchImage together with the sizes below shows the image scaled by
                    // _zoomfactor; at zoom 3, a 20 x 10 image fills a 60 x 30 box.
                    _Selection.SizeMode = PictureBoxSizeMode.StretchImage;
                    // Zoom
                    _Selection.Width = _Selection.Image.Width * _zoomfactor;
                    _Selection.Height = _Selection.Image.Height * _zoomfactor;

                    // (x, y) is the page point the box is centred on, with the scroll offsets
                    // subtracted to get control coordinates. Example: x 200, y 100, a 40 x 20
                    // image at zoom 2 (an 80 x 40 box) and no scrolling give Left 160, Top 80.
                    // Only when both are 0 or less, as with the defaults, does the box go to the
                    // panel's visible top-left.
                    if (x > 0 || y > 0)
                    {
                        _Selection.Left = x - _Selection.Width / 2 - pnlSymbol.HorizontalScroll.Value;
                        _Selection.Top = y - _Selection.Height / 2 - pnlSymbol.VerticalScroll.Value;
                    }
                    else
                    {
                        _Selection.Left = 0;
                        _Selection.Top = 0;
                    }

                    // Each pasted box gets its own drag, menu and border-painting handlers here.
                    _Selection.MouseEnter += new System.EventHandler(SelectionMouseEnter);
                    _Selection.MouseMove += new MouseEventHandler(MoveSelection);
                    _Selection.MouseDown += new MouseEventHandler(SelectionMouseDown);
                    _Selection.MouseUp += new MouseEventHandler(SelectionMouseUp);
                    _Selection.Paint += new PaintEventHandler(PaintSelectionWithBorder);
                    // Cleared so that UpdateSelection does not fill the area under a pasted
                    // selection with the secondary colour on its first move.
                    _FirstSelectionMove = false;

                    pnlSymbol.Controls.Add(_Selection);
                    _Selection.BringToFront();
                    // The timer is started only after the box is on the panel and in front of the
                    // symbol.
                    tmrSelection.Enabled = true;

                }
                else
                {
                    _Selection = null;
                }
            }
            catch (Exception)
            {
                Interaction.MsgBox(GlobalFile.Language.GetString("*LanneTecPaint_ErrorPastingImage"), MsgBoxStyle.Exclamation);
            }
        }



        /// <summary>
        /// Fills the original area of the selection with the secondary color when it is moved for the first time.
        /// </summary>
        /// <remarks></remarks>
        public void UpdateSelection()
        {
            // Only the rectangle and freehand selection tools do anything; for any other tool the
            // call changes nothing. The fill runs at most once per selection, because
            // _FirstSelectionMove is cleared right after it.
            switch (_selectedTool)
            {
                case LanneTecPaint.PaintItem.SelectRectangle:
                    {
                        if ((_Selection != null))
                        {
                            if (_FirstSelectionMove)
                            {
                                if (_Selection.Region == null)
                                {
                                    // The selection's control position plus the scroll offsets
                                    // gives its place in the image drawn by _imgGraphics; with no
                                    // Region, the whole bounding box is filled.
                                    _imgGraphics.FillRectangle(new System.Drawing.SolidBrush(lblSecondaryColor.BackColor), _Selection.Left + pnlSymbol.HorizontalScroll.Value, _Selection.Top + pnlSymbol.VerticalScroll.Value, _Selection.Width, _Selection.Height);
                                }
                                else
                                {
                                    // A Region is in the selection box's own coordinates. So the
                                    // shared _imgGraphics origin is moved to the box's page
                                    // position for the fill and moved back by the same amount
                                    // afterwards; leaving it shifted would offset every later
                                    // drawing on the image.
                                    _imgGraphics.TranslateTransform(_Selection.Left + pnlSymbol.HorizontalScroll.Value, _Selection.Top + pnlSymbol.VerticalScroll.Value);
                                    _imgGraphics.FillRegion(new System.Drawing.SolidBrush(lblSecondaryColor.BackColor), _Selection.Region);
                                    _imgGraphics.TranslateTransform(-_Selection.Left - pnlSymbol.HorizontalScroll.Value, -_Selection.Top - pnlSymbol.VerticalScroll.Value);
                                }

                                _FirstSelectionMove = false;
                            }
                        }

                        break;
                    }

                // Does the same fill as the rectangle case, with the null check and the first-move
                // check combined.
                case LanneTecPaint.PaintItem.SelectFreehand:
                    {
                        if ((_Selection != null) && _FirstSelectionMove)
                        {
                            if (_Selection.Region == null)
                            {
                                _imgGraphics.FillRectangle(new System.Drawing.SolidBrush(lblSecondaryColor.BackColor), _Selection.Left + pnlSymbol.HorizontalScroll.Value, _Selection.Top + pnlSymbol.VerticalScroll.Value, _Selection.Width, _Selection.Height);
                            }
                            else
                            {
                                _imgGraphics.TranslateTransform(_Selection.Left + pnlSymbol.HorizontalScroll.Value, _Selection.Top + pnlSymbol.VerticalScroll.Value);
                                _imgGraphics.FillRegion(new System.Drawing.SolidBrush(lblSecondaryColor.BackColor), _Selection.Region);
                                _imgGraphics.TranslateTransform(-_Selection.Left - pnlSymbol.HorizontalScroll.Value, -_Selection.Top - pnlSymbol.VerticalScroll.Value);
                            }

                            _FirstSelectionMove = false;
                        }

                        break;
                    }
            }
        }

        private void CopyToolStripMenuItem_Click(System.Object sender, System.EventArgs e)
        {
            CopySelectionToClipBoard();
        }

        private void CutToolStripMenuItem_Click(System.Object sender, System.EventArgs e)
        {
            CutSelection();
        }

        private void PasteToolStripMenuItem1_Click(System.Object sender, System.EventArgs e)
        {
            PasteSelectionFromClipboard();
        }

        private void DeleteToolStripMenuItem_Click(System.Object sender, System.EventArgs e)
        {
            DeleteSelection();
        }
        /// <summary>
        /// FlipX mirrors the selection left to right.
        /// </summary>
        private void HorizontalToolStripMenuItem_Click(System.Object sender, System.EventArgs e)
        {
            MirrorSelection(RotateFlipType.RotateNoneFlipX);
        }
        /// <summary>
        /// Rotate180FlipX gives the same result as RotateNoneFlipY, so this mirrors top to bottom.
        /// </summary>
        private void VertikalToolStripMenuItem_Click(System.Object sender, System.EventArgs e)
        {
            MirrorSelection(RotateFlipType.Rotate180FlipX);
        }
        /// <summary>
        /// Rotations go through RotateSelection; only the two flip values above go through
        /// MirrorSelection.
        /// </summary>
        private void Rotate90_Click(object sender, EventArgs e)
        {
            RotateSelection(RotateFlipType.Rotate90FlipNone);
        }
        private void Rotate180_Click(object sender, EventArgs e)
        {
            RotateSelection(RotateFlipType.Rotate180FlipNone);
        }
        private void Rotate270_Click(object sender, EventArgs e)
        {
            RotateSelection(RotateFlipType.Rotate270FlipNone);
        }

        /// <summary>
        /// Accepts only the two mirror modes; any other RotateFlipType, the rotations included, is
        /// ignored. A flip keeps the image's width and height, so the box size still fits the
        /// image.
        /// </summary>
        private void MirrorSelection(RotateFlipType mode)
        {
            if (_Selection != null && _Selection.Image != null)
            {
                switch (mode)
                {
                    case RotateFlipType.RotateNoneFlipX:
                    case RotateFlipType.Rotate180FlipX:
                        {
                            _Selection.Image.RotateFlip(mode);
                            // Cleared as after a paste, so a later UpdateSelection does not fill
                            // the area beneath with the secondary colour.
                            _FirstSelectionMove = false;
                            _changeFlag = true;
                            break;
                        }
                }
            }
        }
        #endregion

    }
}
