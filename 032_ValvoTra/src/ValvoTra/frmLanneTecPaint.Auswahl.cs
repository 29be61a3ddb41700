/*
 * Handles the floating selection of a paint form and the position text written to Label3 on
 * GlobalFile.frmMain0. The selection is a PictureBox kept in _Selection, placed on
 * _pic.ScrollPanel. Pasting builds it from the clipboard and wires its mouse handlers. Dragging it
 * clamps its position to the image and snaps to the zoom grid. UpdateSelection and RotateSelection
 * fill the area it came from with the secondary colour, but only while _FirstSelectionMove is
 * true. The context menu handlers route to copy, cut, paste, delete, mirror and rotate. Control
 * positions are turned into image coordinates by adding the ScrollPanel scroll values, which is
 * why that sum recurs throughout.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Windows.Forms;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using WeifenLuo.WinFormsUI.Docking;
using ValvoTra.My.Resources;

namespace ValvoTra
{
    public partial class frmLanneTecPaint : DockContent
    {

        /// <summary>
        /// Builds the status text from a press or drag between p1 and p2. The text depends on the
        /// mouse button and on _selectedTool.
        /// </summary>
        private void SetCursorInfo(Point p1, Point p2, MouseButtons btn)
        {
            Point startP;
            Point endP;
            string[] textParts;
            double aLeft1;

            //' first check the zoomfactor
            if (_zoomfactor > 1)
            {
                startP = NormalizePoint(p1);
                startP.X = startP.X / _zoomfactor;
                startP.Y = startP.Y / _zoomfactor;

                endP = NormalizePoint(p2);
                endP.X = endP.X / _zoomfactor;
                endP.Y = endP.Y / _zoomfactor;
            }
            else
            {
                startP = p1;
                endP = p2;
            }
            //' check for tools
            if (btn == System.Windows.Forms.MouseButtons.Left | btn == MouseButtons.Right)
            {
                switch (_selectedTool)
                {
                    case ValvoTra.LanneTecPaint.PaintItem.Line: //' line
                            {
                                var withBlock = GlobalFile.frmMain0.Label3;
                                Point pDelta = default(Point);

                                // pDelta is end minus start, so its sign shows the drag direction.
                                pDelta = Point.Subtract(endP, new Size(startP));
                                // The angle is negated because screen Y grows downward, so a drag
                                // up and to the right reads as positive. Example: start 0/0, end
                                // 10/-10 gives atan2(-10, 10) = -45°, shown as 45.00.
                                aLeft1 = -(180 * Math.Atan2(pDelta.Y, pDelta.X) / Math.PI);
                                // Holding Shift rounds the angle to whole degrees before it is
                                // formatted.
                                if ((System.Windows.Forms.Control.ModifierKeys & System.Windows.Forms.Keys.Shift) == System.Windows.Forms.Keys.Shift == true)
                                {
                                    aLeft1 = System.Math.Round(aLeft1);
                                }

                                // The 19 parts are joined into start, character 187, end, then dx,
                                // dY and the localized rotation label with the angle to two
                                // decimals. A character 176 follows the angle.
                                textParts = new string[19];
                                textParts[0] = Conversions.ToString(startP.X);
                                textParts[1] = "/";
                                textParts[2] = Conversions.ToString(startP.Y);
                                textParts[3] = " ";
                                textParts[4] = Conversions.ToString(Strings.Chr(187));
                                textParts[5] = " ";
                                textParts[6] = Conversions.ToString(endP.X);
                                textParts[7] = "/";
                                textParts[8] = Conversions.ToString(endP.Y);
                                textParts[9] = " (dx:";
                                textParts[10] = Conversions.ToString(pDelta.X);
                                textParts[11] = ", dY:";
                                textParts[12] = Conversions.ToString(pDelta.Y);
                                textParts[13] = " ";
                                textParts[14] = GlobalFile.Language.GetString("*Rotation");
                                textParts[15] = ":";
                                textParts[16] = Strings.Format(aLeft1, "0.00");
                                textParts[17] = Conversions.ToString(Strings.Chr(176));
                                textParts[18] = ")";
                                // Example: start 0/0 and end 10/-10 produce start, end, dx:10,
                                // dY:-10 and Rotation:45.00, with the separator characters in
                                // between.
                                withBlock.Text = string.Concat(textParts);
                                pDelta = default(Point);
                                break;
                            }

                    // These four tools share one format: start, end, then the size of the
                    // rectangle spanned by the two points, as width x height.
                    case ValvoTra.LanneTecPaint.PaintItem.Rectangle:
                    case ValvoTra.LanneTecPaint.PaintItem.Circle:
                    case ValvoTra.LanneTecPaint.PaintItem.MoveSelection:
                    case ValvoTra.LanneTecPaint.PaintItem.CloseWindow0:
                            {
                                var withBlock1 = GlobalFile.frmMain0.Label3;
                                // GetRectangleFromPoints supplies the size. The text shows only
                                // its Width and Height, never its position.
                                Rectangle Rect = GetRectangleFromPoints(startP, endP);
                                textParts = new string[14];
                                textParts[0] = Conversions.ToString(startP.X);
                                textParts[1] = "/";
                                textParts[2] = Conversions.ToString(startP.Y);
                                textParts[3] = " ";
                                textParts[4] = Conversions.ToString(Strings.Chr(187));
                                textParts[5] = " ";
                                textParts[6] = Conversions.ToString(endP.X);
                                textParts[7] = "/";
                                textParts[8] = Conversions.ToString(endP.Y);
                                textParts[9] = " (";
                                textParts[10] = Conversions.ToString(Rect.Width);
                                textParts[11] = "x";
                                textParts[12] = Conversions.ToString(Rect.Height);
                                textParts[13] = ")";
                                withBlock1.Text = string.Concat(textParts);
                                Rect = default(Rectangle);
                                break;
                            }

                    default:
                        {
                            var withBlock2 = GlobalFile.frmMain0.Label3;
                            withBlock2.Text = Conversions.ToString(startP.X) + "/" + Conversions.ToString(endP.Y);
                            break;
                        }
                }
            }
            else
            {
                // This branch runs when the mouse is moved without the left or right button. It
                // shows the current position, after the zoom division above.
                var withBlock3 = GlobalFile.frmMain0.Label3;
                withBlock3.Text = Conversions.ToString(startP.X) + "/" + Conversions.ToString(startP.Y);
            }
        }

        /// <summary>
        /// Subtracts each field's remainder modulo _zoomfactor from that field. A rectangle whose
        /// four remainders sum to zero is returned unchanged. _zoomfactor must not be 0, or %
        /// throws DivideByZeroException. Example: zoom 4, Left 10, Width 7 gives X 8 and Width 4.
        /// </summary>
        private Rectangle FitRectangleToZoomfactor(Rectangle rect)
        {
            int diffLeft = rect.Left % _zoomfactor;
            int diffTop = rect.Top % _zoomfactor;
            int diffWidth = rect.Width % _zoomfactor;
            int diffHeight = rect.Height % _zoomfactor;
            // With negative coordinates, % gives a negative remainder, so subtracting it moves the
            // edge toward zero. The sum can then be zero or less even with nonzero remainders.
            // Example: zoom 4, Left -3, Width 3 sums to 0 and returns the rectangle unchanged.
            if (diffLeft + diffTop + diffWidth + diffHeight > 0)
            {
                return new Rectangle(rect.X - diffLeft, rect.Y - diffTop, rect.Width - diffWidth, rect.Height - diffHeight);
            }
            else
            {
                return rect;
            }
        }

        /// <summary>
        /// Cached hand cursor, built on first use. It stays null while the Hand resource yields no
        /// icon handle, so each call tries again.
        /// </summary>
        private System.Windows.Forms.Cursor _selectionHandCursor;

        /// <summary>
        /// Turns the Hand bitmap resource into an icon handle and wraps it in a Cursor once.
        /// Callers treat a null result as a cue to use Cursors.SizeAll.
        /// </summary>
        private System.Windows.Forms.Cursor GetSelectionHandCursor()
        {
            if (_selectionHandCursor == null)
            {
                System.IntPtr iconPtr = ValvoTra.My.Resources.Resources.Hand.GetHicon();
                if (iconPtr != System.IntPtr.Zero)
                {
                    _selectionHandCursor = new System.Windows.Forms.Cursor(iconPtr);
                }
            }
            return _selectionHandCursor;
        }

        /// <summary>
        /// Shows the hand cursor over the selection, or SizeAll when no hand cursor could be built.
        /// </summary>
        private void SelectionMouseEnter(object sender, System.EventArgs e)
        {
            System.Windows.Forms.Cursor handCursor = GetSelectionHandCursor();
            if (handCursor != null)
            {
                _pic.Cursor = handCursor;
            }
            else
            {
                _pic.Cursor = System.Windows.Forms.Cursors.SizeAll;
            }
        }

        /// <summary>
        /// Ends a press on the selection. It restores the cursor, clears _selectionMouseDown, and
        /// turns tmrSelection back on.
        /// </summary>
        private void SelectionMouseUp(object sender, System.Windows.Forms.MouseEventArgs e)
        {
            System.Windows.Forms.Cursor handCursor = GetSelectionHandCursor();
            if (handCursor != null)
            {
                _pic.Cursor = handCursor;
            }
            else
            {
                _pic.Cursor = Cursors.SizeAll;
            }

            _selectionMouseDown = false;
            tmrSelection.Enabled = true;
            // A right-button release opens SelectionMenu at the release point, given in the
            // selection control's own coordinates.
            if (e.Button == System.Windows.Forms.MouseButtons.Right)
            {
                SelectionMenu.Show((Control)_Selection, e.X, e.Y);
            }
        }

        /// <summary>
        /// Drag handler for the selection. Only left-button movement moves it. The sender is read
        /// and written through late binding, so its Left, Top, Width and Height are used as objects
        /// and converted.
        /// </summary>
        private void MoveSelection(object sender, System.Windows.Forms.MouseEventArgs e)
        {
            if (e.Button == MouseButtons.Left)
            {
                Point p = new Point(0, 0);
                // p is the screen cursor position plus _offset. It becomes the new Left and Top of
                // the control in ScrollPanel coordinates.
                p.X = Cursor.Position.X + _offset.X;
                p.Y = Cursor.Position.Y + _offset.Y;
                Point mouseP = new Point(p.X, p.Y);
                // mouseP adds the scroll offsets to p, which turns the candidate position into a
                // position on the image. All bounds below are checked in image terms.
                mouseP.X = mouseP.X + _pic.ScrollPanel.HorizontalScroll.Value;
                mouseP.Y = mouseP.Y + _pic.ScrollPanel.VerticalScroll.Value;
                if (_zoomfactor > 1)
                {
                    // When zoomed, the control moves only when the image position is a multiple of
                    // _zoomfactor, so it snaps to whole source pixels. Example: zoom 4 accepts 16
                    // and 20 but ignores 17 to 19, leaving the control in place.
                    if (mouseP.X % _zoomfactor == 0)
                    {
                        // Inside the image, the new Left is taken as is. Left of 0 pins the
                        // control to image x 0, which is -scroll in panel terms. Past the right
                        // edge pins its right side to the image width.
                        if (mouseP.X >= 0 & Conversions.ToDouble(Operators.AddObject(mouseP.X, Microsoft.VisualBasic.CompilerServices.NewLateBinding.LateGet(sender, null, "Width", new object[] { }, null, null, null))) <= Conversions.ToDouble(_zoomedImg.Image.Width))
                        {
                            Microsoft.VisualBasic.CompilerServices.NewLateBinding.LateSet(sender, null, "Left", new object[] { p.X }, null, null);
                        }
                        else if (mouseP.X < 0)
                        {
                            Microsoft.VisualBasic.CompilerServices.NewLateBinding.LateSet(sender, null, "Left", new object[] { -_pic.ScrollPanel.HorizontalScroll.Value }, null, null);
                        }
                        else if (Conversions.ToDouble(Operators.AddObject(mouseP.X, Microsoft.VisualBasic.CompilerServices.NewLateBinding.LateGet(sender, null, "Width", new object[] { }, null, null, null))) > Conversions.ToDouble(_zoomedImg.Image.Width))
                        {
                            // Example: zoomed image width 200, control width 50, scroll 30,
                            // mouseP.X 170. 170+50 exceeds 200, so Left becomes 200-50-30 = 120,
                            // which is image x 150.
                            Microsoft.VisualBasic.CompilerServices.NewLateBinding.LateSet(sender, null, "Left", new object[] { Operators.SubtractObject(Operators.SubtractObject(_zoomedImg.Image.Width, Microsoft.VisualBasic.CompilerServices.NewLateBinding.LateGet(sender, null, "Width", new object[] { }, null, null, null)), _pic.ScrollPanel.HorizontalScroll.Value) }, null, null);
                        }
                    }

                    // The same snapping and three-way clamp apply vertically, against the zoomed
                    // image height and the vertical scroll.
                    if (mouseP.Y % _zoomfactor == 0)
                    {
                        if (mouseP.Y >= 0 & Conversions.ToDouble(Operators.AddObject(mouseP.Y, Microsoft.VisualBasic.CompilerServices.NewLateBinding.LateGet(sender, null, "Height", new object[] { }, null, null, null))) <= Conversions.ToDouble(_zoomedImg.Image.Height))
                        {
                            Microsoft.VisualBasic.CompilerServices.NewLateBinding.LateSet(sender, null, "Top", new object[] { p.Y }, null, null);
                        }
                        else if (mouseP.Y < 0)
                        {
                            Microsoft.VisualBasic.CompilerServices.NewLateBinding.LateSet(sender, null, "Top", new object[] { -_pic.ScrollPanel.VerticalScroll.Value }, null, null);
                        }
                        else if (Conversions.ToDouble(Operators.AddObject(mouseP.Y, Microsoft.VisualBasic.CompilerServices.NewLateBinding.LateGet(sender, null, "Height", new object[] { }, null, null, null))) > Conversions.ToDouble(_zoomedImg.Image.Height))
                        {
                            Microsoft.VisualBasic.CompilerServices.NewLateBinding.LateSet(sender, null, "Top", new object[] { Operators.SubtractObject(Operators.SubtractObject(_zoomedImg.Image.Height, Microsoft.VisualBasic.CompilerServices.NewLateBinding.LateGet(sender, null, "Height", new object[] { }, null, null, null)), _pic.ScrollPanel.VerticalScroll.Value) }, null, null);
                        }
                    }
                }
                else
                {
                    // Unzoomed, there is no snapping. The same clamp runs against the size of
                    // _pic.MyPicture.Image, so every mouse step moves the control.
                    if (mouseP.X >= 0 & Conversions.ToDouble(Operators.AddObject(mouseP.X, Microsoft.VisualBasic.CompilerServices.NewLateBinding.LateGet(sender, null, "Width", new object[] { }, null, null, null))) <= Conversions.ToDouble(_pic.MyPicture.Image.Width))
                    {
                        Microsoft.VisualBasic.CompilerServices.NewLateBinding.LateSet(sender, null, "Left", new object[] { p.X }, null, null);
                    }
                    else if (mouseP.X < 0)
                    {
                        Microsoft.VisualBasic.CompilerServices.NewLateBinding.LateSet(sender, null, "Left", new object[] { -_pic.ScrollPanel.HorizontalScroll.Value }, null, null);
                    }
                    else if (Conversions.ToDouble(Operators.AddObject(mouseP.X, Microsoft.VisualBasic.CompilerServices.NewLateBinding.LateGet(sender, null, "Width", new object[] { }, null, null, null))) > Conversions.ToDouble(_pic.MyPicture.Image.Width))
                    {
                        Microsoft.VisualBasic.CompilerServices.NewLateBinding.LateSet(sender, null, "Left", new object[] { Operators.SubtractObject(Operators.SubtractObject(_pic.MyPicture.Image.Width, Microsoft.VisualBasic.CompilerServices.NewLateBinding.LateGet(sender, null, "Width", new object[] { }, null, null, null)), _pic.ScrollPanel.HorizontalScroll.Value) }, null, null);
                    }

                    if (mouseP.Y >= 0 & Conversions.ToDouble(Operators.AddObject(mouseP.Y, Microsoft.VisualBasic.CompilerServices.NewLateBinding.LateGet(sender, null, "Height", new object[] { }, null, null, null))) <= Conversions.ToDouble(_pic.MyPicture.Image.Height))
                    {
                        Microsoft.VisualBasic.CompilerServices.NewLateBinding.LateSet(sender, null, "Top", new object[] { p.Y }, null, null);
                    }
                    else if (mouseP.Y < 0)
                    {
                        Microsoft.VisualBasic.CompilerServices.NewLateBinding.LateSet(sender, null, "Top", new object[] { -_pic.ScrollPanel.VerticalScroll.Value }, null, null);
                    }
                    else if (Conversions.ToDouble(Operators.AddObject(mouseP.Y, Microsoft.VisualBasic.CompilerServices.NewLateBinding.LateGet(sender, null, "Height", new object[] { }, null, null, null))) > Conversions.ToDouble(_pic.MyPicture.Image.Height))
                    {
                        Microsoft.VisualBasic.CompilerServices.NewLateBinding.LateSet(sender, null, "Top", new object[] { Operators.SubtractObject(Operators.SubtractObject(_pic.MyPicture.Image.Height, Microsoft.VisualBasic.CompilerServices.NewLateBinding.LateGet(sender, null, "Height", new object[] { }, null, null, null)), _pic.ScrollPanel.VerticalScroll.Value) }, null, null);
                    }
                }

                // dx and dy are the control's current Left and Top minus _SelectionX and
                // _SelectionY. They are in panel pixels, so at zoom they count zoomed pixels.
                int dx = Conversions.ToInteger(Operators.SubtractObject(Microsoft.VisualBasic.CompilerServices.NewLateBinding.LateGet(sender, null, "left", new object[] { }, null, null, null), _SelectionX));
                int dy = Conversions.ToInteger(Operators.SubtractObject(Microsoft.VisualBasic.CompilerServices.NewLateBinding.LateGet(sender, null, "Top", new object[] { }, null, null, null), _SelectionY));
                GlobalFile.frmMain0.Label3.Text = "dX: ";
                // Negative values already carry a minus sign from ToString. Zero gets ± and
                // positive values get +, so 5 shows as +5 and 0 as ±0.
                switch (dx)
                {
                    case var negativeX when negativeX < 0:
                        {
                            GlobalFile.frmMain0.Label3.Text = GlobalFile.frmMain0.Label3.Text + dx.ToString();
                            break;
                        }

                    case 0:
                        {
                            GlobalFile.frmMain0.Label3.Text = GlobalFile.frmMain0.Label3.Text + "±" + dx.ToString();
                            break;
                        }

                    case var positiveX when positiveX > 0:
                        {
                            GlobalFile.frmMain0.Label3.Text = GlobalFile.frmMain0.Label3.Text + "+" + dx.ToString();
                            break;
                        }
                }

                GlobalFile.frmMain0.Label3.Text = GlobalFile.frmMain0.Label3.Text + ", dY: ";
                switch (dy)
                {
                    
                    case var negativeY when negativeY < 0:
                        {
                            GlobalFile.frmMain0.Label3.Text = GlobalFile.frmMain0.Label3.Text + dy.ToString();
                            break;
                        }

                    case 0:
                        {
                            GlobalFile.frmMain0.Label3.Text = GlobalFile.frmMain0.Label3.Text + "±" + dy.ToString();
                            break;
                        }

                    case var positiveY when positiveY > 0:
                        {
                            GlobalFile.frmMain0.Label3.Text = GlobalFile.frmMain0.Label3.Text + "+" + dy.ToString();
                            break;
                        }
                }


                //' show the final position too
                GlobalFile.frmMain0.Label3.Text = GlobalFile.frmMain0.Label3.Text + " (" + (Conversions.ToInteger(Microsoft.VisualBasic.CompilerServices.NewLateBinding.LateGet(sender, null, "Left", new object[] { }, null, null, null)) + _pic.ScrollPanel.HorizontalScroll.Value) + ", " + (Conversions.ToInteger(Microsoft.VisualBasic.CompilerServices.NewLateBinding.LateGet(sender, null, "Top", new object[] { }, null, null, null)) + _pic.ScrollPanel.VerticalScroll.Value) + ")";
                p = default(Point);
                mouseP = default(Point);
            }
        }

        /// <summary>
        /// Copies before deleting, so the clipboard is filled from the selection as it stands
        /// before DeleteSelection acts on it.
        /// </summary>
        public void CutSelection()
        {
            CopySelectionToClipBoard();
            DeleteSelection();
        }

        /// <summary>
        /// Creates a new floating selection from the clipboard. When x or y is positive, it is
        /// centred on (x, y). Otherwise it goes to the top-left of the panel's visible area. On any
        /// exception a localized message box is shown and nothing is rethrown.
        /// </summary>
        public void PasteSelectionFromClipboard(int x = 0, int y = 0)
        {
            try
            {
                Image[] imgs;
                // A selection that is still open is ended first with EndSelectionMode(true) before
                // _Selection is replaced.
                if (_Selection != null)
                {
                    EndSelectionMode(true);
                }

                _Selection = new PictureBox();
                // When zoomed, only the custom _vZoomedImages_ format is used: element 0 becomes
                // Image and element 1 becomes BackgroundImage. A plain clipboard image is ignored
                // in this mode, which leaves Image null.
                if (_zoomfactor > 1)
                {
                    if (Clipboard.ContainsData("_vZoomedImages_"))
                    {
                        imgs = (Image[])Clipboard.GetData("_vZoomedImages_");
                        if (imgs != null)
                        {
                            _Selection.Image = imgs[0];
                            _Selection.BackgroundImage = imgs[1];
                        }

                        imgs = null;
                    }
                }
                else if (Clipboard.ContainsImage())
                {
                    _Selection.Image = Clipboard.GetImage();
                }
                else if (Clipboard.ContainsData("_vZoomedImages_"))
                {
                    imgs = (Image[])Clipboard.GetData("_vZoomedImages_");
                    if (imgs != null)
                    {
                        _Selection.Image = imgs[1];
                    }

                    imgs = null;
                }

                // With no image found, the else branch drops the new PictureBox. Nothing is added
                // to the panel and _Selection ends up null.
                if (_Selection.Image != null)
                {
                    var withBlock = _Selection;
                    withBlock.BorderStyle = BorderStyle.None;
                    withBlock.Width = _Selection.Image.Width;
                    withBlock.Height = _Selection.Image.Height;
                    // The click point is given in image coordinates, so the scroll values are
                    // subtracted to get panel coordinates. Example: x 100, width 40, horizontal
                    // scroll 30 gives Left 100-20-30 = 50.
                    if (x > 0 | y > 0)
                    {
                        withBlock.Left = x - withBlock.Width / 2 - _pic.ScrollPanel.HorizontalScroll.Value;
                        withBlock.Top = y - withBlock.Height / 2 - _pic.ScrollPanel.VerticalScroll.Value;
                    }
                    else
                    {
                        withBlock.Left = 0;
                        withBlock.Top = 0;
                    }

                    withBlock = null;
                    // These handlers are attached to the new PictureBox only after an image is
                    // known to be present.
                    _Selection.MouseEnter += SelectionMouseEnter;
                    _Selection.MouseMove += MoveSelection;
                    _Selection.MouseDown += SelectionMouseDown;
                    _Selection.MouseUp += SelectionMouseUp;
                    _Selection.Paint += PaintSelectionWithBorder;
                    // With _FirstSelectionMove false, UpdateSelection will not fill the area under
                    // a pasted selection when it is later moved or rotated.
                    _FirstSelectionMove = false;
                    _pic.ScrollPanel.Controls.Add(_Selection);
                    // The control is brought to the front so it draws above the picture in the
                    // same ScrollPanel.
                    _Selection.BringToFront();
                    tmrSelection.Enabled = true;
                }
                else
                {
                    _Selection = null;
                }
            }
            catch (Exception ex)
            {
                Interaction.MsgBox(GlobalFile.Language.GetString("*LanneTecPaint_ErrorPastingImage"), MsgBoxStyle.Exclamation, null);
            }
        }

        /// <summary>
        /// Removes the text box in _vtb. When DrawText is true, the text is first drawn into the
        /// image. The change flags are set whenever a text box existed, even if nothing was drawn.
        /// RemoveFontHandlers runs in every case, including when _vtb is null.
        /// </summary>
        public void EndTextMode(bool DrawText)
        {
            if (_vtb != null)
            {
                if (DrawText)
                {
                    _vtb.DrawTextToImage();
                }

                _pic.ScrollPanel.Controls.Remove(_vtb);
                _vtb = null;
                _changeFlag = true;
                GlobalFile.SetChangeFlag(true);
            }

            RemoveFontHandlers();
        }

        /// <summary>
        /// For the move and rotate tools, fills the selection's source area on the image with the
        /// secondary colour the first time this runs. _FirstSelectionMove is then cleared so it
        /// happens only once. Other tools do nothing here.
        /// </summary>
        public void UpdateSelection()
        {
            switch (_selectedTool)
            {
                case ValvoTra.LanneTecPaint.PaintItem.MoveSelection: //' move selection
                        {
                            if (_Selection != null)
                            {
                                if (_FirstSelectionMove == true)
                                {
                                    //' delete the area of the selection from the image
                                    if (_Selection.Region == null)
                                    {
                                        // Region is a simple rectangle
                                        _imgGraphics.FillRectangle(new System.Drawing.SolidBrush(lblSecondaryColor.BackColor), checked(_Selection.Left + _pic.ScrollPanel.HorizontalScroll.Value), checked(_Selection.Top + _pic.ScrollPanel.VerticalScroll.Value), _Selection.Width, _Selection.Height);
                                    }
                                    else
                                    {
                                        // Region is complex (e.g. rotated first)
                                        checked
                                        {
                                            // A Region is relative to the selection's own
                                            // top-left. The graphics origin is shifted to the
                                            // selection's image position before FillRegion and
                                            // shifted back after. Without the reverse shift, later
                                            // drawing on _imgGraphics would be offset. The checked
                                            // blocks throw OverflowException if an int sum
                                            // overflows.
                                            _imgGraphics.TranslateTransform(_Selection.Left + _pic.ScrollPanel.HorizontalScroll.Value, _Selection.Top + _pic.ScrollPanel.VerticalScroll.Value);
                                        }

                                        _imgGraphics.FillRegion(new System.Drawing.SolidBrush(lblSecondaryColor.BackColor), _Selection.Region);
                                        checked
                                        {
                                            _imgGraphics.TranslateTransform(-_Selection.Left - _pic.ScrollPanel.HorizontalScroll.Value, -_Selection.Top - _pic.ScrollPanel.VerticalScroll.Value);
                                        }
                                    }

                                    _FirstSelectionMove = false;
                                }
                            }
                            break;
                        }

                case ValvoTra.LanneTecPaint.PaintItem.RotateSelection:
                        {
                            // Same clearing as the move case, run only when a selection exists and
                            // _FirstSelectionMove is still set.
                            if (_Selection != null && _FirstSelectionMove)
                            {
                                //' delete the area of the selection from the image
                                if (_Selection.Region == null)
                                    // Region is a simple rectangle
                                    _imgGraphics.FillRectangle(new System.Drawing.SolidBrush(lblSecondaryColor.BackColor), _Selection.Left + _pic.ScrollPanel.HorizontalScroll.Value, _Selection.Top + _pic.ScrollPanel.VerticalScroll.Value, _Selection.Width, _Selection.Height);
                                else
                                {
                                    // Region is complex (e.g. rotated first)
                                    checked
                                    {
                                        _imgGraphics.TranslateTransform(_Selection.Left + _pic.ScrollPanel.HorizontalScroll.Value, _Selection.Top + _pic.ScrollPanel.VerticalScroll.Value);
                                    }

                                    _imgGraphics.FillRegion(new System.Drawing.SolidBrush(lblSecondaryColor.BackColor), _Selection.Region);
                                    checked
                                    {
                                        _imgGraphics.TranslateTransform(-_Selection.Left - _pic.ScrollPanel.HorizontalScroll.Value, -_Selection.Top - _pic.ScrollPanel.VerticalScroll.Value);
                                    }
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


        /// <summary>
        /// Pastes at the mouse position taken relative to the zoomed image, or else the picture.
        /// When neither exists, p stays (0, 0) and the paste goes to the top-left.
        /// </summary>
        private void PasteToolStripMenuItem1_Click(System.Object sender, System.EventArgs e)
        {
            Point p = new Point();
            if (_zoomedImg != null)
            {
                p = _zoomedImg.PointToClient(Control.MousePosition);
            }
            else if (_pic.MyPicture != null)
            {
                p = _pic.MyPicture.PointToClient(Control.MousePosition);
            }

            PasteSelectionFromClipboard(p.X, p.Y);
            p = default(Point);
        }


        private void DeleteToolStripMenuItem_Click(System.Object sender, System.EventArgs e)
        {
            DeleteSelection();
        }


        private void HorizontalToolStripMenuItem_Click(System.Object sender, System.EventArgs e)
        {
            MirrorSelection(RotateFlipType.RotateNoneFlipX);
        }


        /// <summary>
        /// Rotate180FlipX gives the same result as RotateNoneFlipY, a vertical flip.
        /// </summary>
        private void VertikalToolStripMenuItem_Click(System.Object sender, System.EventArgs e)
        {
            MirrorSelection(RotateFlipType.Rotate180FlipX);
        }


        private void Rotate90_Click(System.Object sender, System.EventArgs e)
        {
            RotateSelection(RotateFlipType.Rotate90FlipNone);
        }


        private void Rotate180_Click(System.Object sender, System.EventArgs e)
        {
            RotateSelection(RotateFlipType.Rotate180FlipNone);
        }


        private void Rotate270_Click(System.Object sender, System.EventArgs e)
        {
            RotateSelection(RotateFlipType.Rotate270FlipNone);
        }


        /// <summary>
        /// Flips the selection's Image, and its BackgroundImage when present, in place. Only the
        /// horizontal and vertical modes act; any other mode leaves the images unchanged. The area
        /// under the selection is not filled here, and clearing _FirstSelectionMove stops
        /// UpdateSelection from filling it later.
        /// </summary>
        private void MirrorSelection(RotateFlipType mode)
        {
            if (_Selection != null && _Selection.Image != null)
            {
                //' flip the Image
                switch (mode)
                {
                    case RotateFlipType.RotateNoneFlipX: // horizontal
                    case RotateFlipType.Rotate180FlipX: // vertical
                            {
                                _Selection.Image.RotateFlip(mode);
                                if (_Selection.BackgroundImage != null)
                                {
                                    _Selection.BackgroundImage.RotateFlip(mode);
                                }

                                _FirstSelectionMove = false;
                                _changeFlag = true;
                                GlobalFile.SetChangeFlag(true);
                                break;
                            }
                }
            }
        }

        /// <summary>
        /// Rotates the selection in place. On its first change it saves the current picture with
        /// PushToUndoStack, fills the source area with the secondary colour, then keeps the rotated
        /// control inside the image's right and bottom edges. The change flags are set afterwards,
        /// whatever the mode.
        /// </summary>
        private void RotateSelection(RotateFlipType mode)
        {
            if (_Selection != null && _Selection.Image != null)
            {
                // The undo push comes before any fill, so the saved picture still holds the pixels
                // under the selection.
                if (_FirstSelectionMove)
                    PushToUndoStack(_pic.MyPicture.Image);

                switch (mode)
                {
                    
                    case RotateFlipType.Rotate90FlipNone:
                    case RotateFlipType.Rotate180FlipNone:
                    case RotateFlipType.Rotate270FlipNone: // rotate
                            {
                                if (_FirstSelectionMove)
                                {
                                    if (_Selection.Region == null)
                                    {
                                        // Region is a simple rectangle
                                        if (_zoomfactor > 1)
                                        {
                                            checked
                                            {
                                                _zoomedGraphics.FillRectangle(new System.Drawing.SolidBrush(lblSecondaryColor.BackColor), _Selection.Left + _pic.ScrollPanel.HorizontalScroll.Value, _Selection.Top + _pic.ScrollPanel.VerticalScroll.Value, _Selection.Width, _Selection.Height);
                                            }
                                            checked {
                                                _imgGraphics.FillRectangle(
                                                    new System.Drawing.SolidBrush(lblSecondaryColor.BackColor),
                                                    (_Selection.Left + _pic.ScrollPanel.HorizontalScroll.Value) / _zoomfactor,
                                                    (_Selection.Top + _pic.ScrollPanel.VerticalScroll.Value) / _zoomfactor,
                                                    _Selection.Width / _zoomfactor,
                                                    _Selection.Height / _zoomfactor);
                                            }
                                        }
                                        else
                                        {
                                            checked
                                            {
                                                _imgGraphics.FillRectangle(new System.Drawing.SolidBrush(lblSecondaryColor.BackColor), _Selection.Left + _pic.ScrollPanel.HorizontalScroll.Value, _Selection.Top + _pic.ScrollPanel.VerticalScroll.Value, _Selection.Width, _Selection.Height);
                                            }
                                        }

                                    }
                                    else if (_zoomfactor <= 1)
                                    {
                                        // Region is complex (e.g. rotated first)
                                        checked
                                        {
                                            _imgGraphics.TranslateTransform(_Selection.Left + _pic.ScrollPanel.HorizontalScroll.Value, _Selection.Top + _pic.ScrollPanel.VerticalScroll.Value);
                                        }

                                        _imgGraphics.FillRegion(new System.Drawing.SolidBrush(lblSecondaryColor.BackColor), _Selection.Region);
                                        checked
                                        {
                                            _imgGraphics.TranslateTransform(-_Selection.Left - _pic.ScrollPanel.HorizontalScroll.Value, -_Selection.Top - _pic.ScrollPanel.VerticalScroll.Value);
                                        }
                                    }

                                    _FirstSelectionMove = false;
                                }                               

                                // A quarter turn swaps width and height, so the control is resized
                                // to match the rotated image. 180° keeps its size.
                                if (mode == RotateFlipType.Rotate90FlipNone | mode == RotateFlipType.Rotate270FlipNone)
                                {
                                    if (_Selection.Width != _Selection.Height)
                                    {
                                        int l = _Selection.Width;
                                        _Selection.Width = _Selection.Height;
                                        _Selection.Height = l;
                                    }
                                }

                                if (_zoomfactor > 1)
                                {
                                    // Only overflow past the right and bottom edges is corrected.
                                    // The control is shifted back by the overflow. Example: Left
                                    // 150, width 80, scroll 0, image width 200 overflows by 30, so
                                    // Left becomes 120.
                                    if (checked(_Selection.Left + _Selection.Width + _pic.ScrollPanel.HorizontalScroll.Value) > _zoomedImg.Image.Width)
                                    {
                                        // too right
                                        checked
                                        {
                                            _Selection.Left -= _Selection.Left + _Selection.Width + _pic.ScrollPanel.HorizontalScroll.Value - _zoomedImg.Image.Width;
                                        }
                                    }

                                    if (checked(_Selection.Top + _Selection.Height + _pic.ScrollPanel.VerticalScroll.Value) > _zoomedImg.Image.Height)
                                    {
                                        // too buttom
                                        checked
                                        {
                                            _Selection.Top -= _Selection.Top + _Selection.Height + _pic.ScrollPanel.VerticalScroll.Value - _zoomedImg.Image.Height;
                                        }
                                    }
                                }
                                else
                                {
                                    if (checked(_Selection.Left + _Selection.Width + _pic.ScrollPanel.HorizontalScroll.Value) > _pic.MyPicture.Image.Width)
                                    {
                                        // too right
                                        checked
                                        {
                                            _Selection.Left -= _Selection.Left + _Selection.Width + _pic.ScrollPanel.HorizontalScroll.Value - _pic.MyPicture.Image.Width;
                                        }
                                    }

                                    if (checked(_Selection.Top + _Selection.Height + _pic.ScrollPanel.VerticalScroll.Value) > _pic.MyPicture.Image.Height)
                                    {
                                        // too buttom
                                        checked
                                        {
                                            _Selection.Top -= _Selection.Top + _Selection.Height + _pic.ScrollPanel.VerticalScroll.Value - _pic.MyPicture.Image.Height;
                                        }
                                    }
                                }

                                // The images are rotated after the control is resized, so the
                                // rotated image fits the new width and height.
                                _Selection.Image.RotateFlip(mode);
                                if (_Selection.BackgroundImage != null)
                                {
                                    _Selection.BackgroundImage.RotateFlip(mode);
                                }
                                
                                break;
                            }                        
                }
                _FirstSelectionMove = false;
                _changeFlag = true;
                GlobalFile.SetChangeFlag(true);
            }
        }
    }
}
