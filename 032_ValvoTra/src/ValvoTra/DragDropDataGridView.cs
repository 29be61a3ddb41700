/*
 * A DataGridView subclass that paints every data cell itself, drawing either an image or a label
 * made of the row and column indexes, and that can start a copy drag of the selected cells.
 * OnMouseUp recognises double clicks by comparing each left mouse-up with the previous one in time
 * and distance, then selects only the hit cell and raises the cell double-click event. When a
 * left-button drag leaves the drag box, GetCellsToDragOrCopy records the selected cell coordinates
 * and the current group, DoDragDrop runs with the control's Name as its data, and DragDropEnded is
 * raised. While PerformingDragDrop is true, selected cells are painted darkened, with the drag
 * symbols that addDragSymbol stored under each cell's offset from the point given to
 * setMinSelection. Most handlers log and swallow their exceptions.
 */
using Microsoft.VisualBasic.CompilerServices;
using System;
using System.Collections;
using System.Collections.Generic;
using System.Drawing;
using System.Windows.Forms;
/// <summary>
/// This class uses overrides to enable drag and drop of both cells and images.
/// </summary>

namespace ValvoTra
{
    public class DragDropDataGridView : DataGridView
    {
        private bool _allowMultiRowDrag;

        private bool _dragDropEnabled;

        private bool _dragging;

        /// <summary>
        /// Area around the mouse-down point that the pointer must leave before OnMouseMove starts a
        /// drag; Rectangle.Empty means no drag is pending.
        /// </summary>
        private Rectangle _dragBoxFromMouseDown;

        private int _rowIndexFromMouseDown;

        /// <summary>
        /// When not null, a left-button press is pending; OnMouseMove and OnMouseUp set it back to
        /// null so one press starts at most one drag.
        /// </summary>
        private MouseEventArgs _lastLeftMouseDownArgs;

        /// <summary>
        /// Time and position of the previous left mouse-up, used as the reference point for
        /// double-click detection. The time starts at DateTime.MinValue, so the first click can
        /// never count as the second half of a double click.
        /// </summary>
        private DateTime _lastMouseUpTime;

        private int _lastMouseUpX;

        private int _lastMouseUpY;

        /// <summary>
        /// Images shown during a drag, keyed by a cell's column and row offset from
        /// (_minSelectedCol, _minSelectedRow) rather than by absolute cell position.
        /// </summary>
        private Hashtable _htDragSymbols;

        private int _minSelectedCol;

        private int _minSelectedRow;

        /// <summary>
        /// Width and height given to every column and row by setCellSize; OnCellPainting also
        /// derives the largest image side from it.
        /// </summary>
        private int _cellSize;

        private int _currentGroup;

        private string _currentGroupName;

        /// <summary>
        /// Copy of _currentGroup taken when the drag cells are recorded, so it keeps that value
        /// even if CurrentGroup changes later during the drag.
        /// </summary>
        private int _dragDropGroup;

        /// <summary>
        /// Column and row of each cell that was selected when the last drag was prepared;
        /// resetSelection selects these cells again.
        /// </summary>
        private List<Point> _dragDropCells;

        /// <summary>
        /// While true, OnCellPainting treats every cell as unselected.
        /// </summary>
        private bool _startNewSelection;

        public event DragDropEndedEventHandler DragDropEnded;

        /// <summary>
        /// dragDropEnabled decides whether a mouse drag calls DoDragDrop at all. Double buffering
        /// reduces flicker from the full custom painting, and selected cells get a light gray
        /// background.
        /// </summary>
        public DragDropDataGridView(bool dragDropEnabled)
        {
            _allowMultiRowDrag = true;
            // Overwritten two lines later by the constructor argument.
            _dragDropEnabled = true;
            _dragging = false;
            _dragDropEnabled = dragDropEnabled;
            DoubleBuffered = true;
            DefaultCellStyle.SelectionBackColor = Color.LightGray;
        }

        /// <summary>
        /// Switches the painting mode: while true, selected cells show their drag symbol under a
        /// dark overlay instead of the normal selection look.
        /// </summary>
        public bool PerformingDragDrop
        {
            get
            {
                return _dragging;
            }
            set
            {
                _dragging = value;
            }
        }

        public int CurrentGroup
        {
            get
            {
                return _currentGroup;
            }
            set
            {
                _currentGroup = value;
            }
        }

        public string CurrentGroupName
        {
            get
            {
                return _currentGroupName;
            }
            set
            {
                _currentGroupName = value;
            }
        }

        public int DragDropGroup
        {
            get
            {
                return _dragDropGroup;
            }
        }

        /// <summary>
        /// Filled by GetCellsToDragOrCopy; stays null until the first call and is emptied rather
        /// than replaced afterwards.
        /// </summary>
        public List<Point> dragDropCells
        {
            get
            {
                return _dragDropCells;
            }
        }

        /// <summary>
        /// Handles only the left button; mouse-ups from other buttons do nothing here, and the base
        /// handler is not called for them.
        /// </summary>
        protected override void OnMouseUp(MouseEventArgs e)
        {
            try
            {
                if ((e.Button & MouseButtons.Left) == MouseButtons.Left)
                {
                    // A mouse-up ends any pending drag, so the press state is cleared before
                    // anything else happens.
                    _startNewSelection = false;
                    _lastLeftMouseDownArgs = null;
                    _dragBoxFromMouseDown = Rectangle.Empty;
                    // Taken before the stored position is overwritten, because the double-click
                    // test compares the new point with the previous mouse-up.
                    DataGridView.HitTestInfo hitTestInfo = base.HitTest(e.X, e.Y);
                    bool isDoubleClick = false;
                    Size doubleClickSize = SystemInformation.DoubleClickSize;
                    // The box is centred on the previous mouse-up and sized by the system
                    // double-click size. For example, a 4x4 size and a previous up at (100, 50)
                    // give x 98 to 102 and y 48 to 52.
                    int boxLeft = checked((int)Math.Round((double)_lastMouseUpX - (double)doubleClickSize.Width / 2.0));
                    int boxRight = checked((int)Math.Round((double)_lastMouseUpX + (double)doubleClickSize.Width / 2.0));
                    int boxTop = checked((int)Math.Round((double)_lastMouseUpY - (double)doubleClickSize.Height / 2.0));
                    int boxBottom = checked((int)Math.Round((double)_lastMouseUpY + (double)doubleClickSize.Height / 2.0));
                    DateTime now = DateTime.Now;
                    TimeSpan sinceLastUp = now.Subtract(_lastMouseUpTime);
                    TimeSpan doubleClickTime = new TimeSpan(0, 0, 0, 0, SystemInformation.DoubleClickTime);
                    // Both checks must pass: the time since the previous mouse-up must be no
                    // longer than the system double-click time, and the point must fall inside the
                    // box, edges included.
                    if (sinceLastUp <= doubleClickTime && e.X >= boxLeft && e.X <= boxRight && e.Y >= boxTop && e.Y <= boxBottom)
                    {
                        isDoubleClick = true;
                    }
                    // Every left mouse-up, double click or not, becomes the reference for the next
                    // one, so a triple click is seen as two overlapping double clicks.
                    _lastMouseUpTime = now;
                    _lastMouseUpX = e.X;
                    _lastMouseUpY = e.Y;
                    // A double click replaces the whole selection with the single hit cell and
                    // raises CellMouseDoubleClick directly, skipping base.OnMouseUp. If the hit is
                    // outside the cells, the index is -1, the indexer throws, and the catch below
                    // logs the error.
                    if (isDoubleClick)
                    {
                        ClearSelection();
                        base[hitTestInfo.ColumnIndex, hitTestInfo.RowIndex].Selected = true;
                        base.OnCellMouseDoubleClick(new DataGridViewCellMouseEventArgs(hitTestInfo.ColumnIndex, hitTestInfo.RowIndex, e.X, e.Y, e));
                    }
                    else
                    {
                        base.OnMouseUp(e);
                    }
                }
            }
            catch (Exception projectError)
            {
                // Records the exception in the Visual Basic runtime error state, passes its text
                // to GlobalFile.WriteToErrorLog, and then clears that state, so no exception
                // leaves this method.
                ProjectData.SetProjectError(projectError);
                Exception ex = projectError;
                GlobalFile.WriteToErrorLog(ex.ToString());
                ProjectData.ClearProjectError();
            }
        }

        protected override void OnMouseMove(MouseEventArgs e)
        {
            // A drag can start only while a press is pending and the left button is still held;
            // any other move turns off the new-selection flag.
            if (_lastLeftMouseDownArgs != null && (e.Button & MouseButtons.Left) == MouseButtons.Left)
            {
                // Moving inside the drag box does nothing, which lets small jitter during a click
                // pass without starting a drag.
                if (_dragBoxFromMouseDown != Rectangle.Empty && !_dragBoxFromMouseDown.Contains(e.X, e.Y))
                {
                    // Cleared before DoDragDrop so that further moves during the same press do not
                    // start a second drag.
                    _lastLeftMouseDownArgs = null;
                    _dragBoxFromMouseDown = Rectangle.Empty;
                    if (_dragDropEnabled)
                    {
                        // Records the selected cells even when no cell will be dragged; the drag
                        // starts only when at least one cell is selected.
                        bool cellsToDragOrCopy = GetCellsToDragOrCopy();
                        if (cellsToDragOrCopy)
                        {
                            // DoDragDrop blocks until the drop ends. The data carried is only the
                            // grid's Name, so a drop target has to read the cells from this grid's
                            // dragDropCells and DragDropGroup.
                            DragDropEffects dragDropEffects = DoDragDrop(Name, DragDropEffects.Copy);
                            DragDropEndedEventHandler dragDropEndedEvent = DragDropEnded;
                            if (dragDropEndedEvent != null)
                            {
                                // Raised after every drag this grid starts, whatever effect
                                // DoDragDrop returns, including a cancelled drop.
                                dragDropEndedEvent();
                            }
                        }
                    }
                }
            }
            else
            {
                _startNewSelection = false;
            }
            // The base handler runs on every move, including after a drag has finished.
            base.OnMouseMove(e);
        }

        /// <summary>
        /// Paints data cells only; headers, with an index of -1, fall through to default painting.
        /// Each data cell is drawn either as an image cell or as a text-label cell, and the finally
        /// block disposes the font, brush, bitmap and graphics created for it.
        /// </summary>
        protected override void OnCellPainting(DataGridViewCellPaintingEventArgs e)
        {
            Font font = null;
            SolidBrush solidBrush = null;
            Bitmap bitmap = null;
            Graphics graphics = null;
            Image image = null;
            try
            {
                if (e.ColumnIndex >= 0 && e.RowIndex >= 0)
                {
                    // Fixed 12-pixel inset on the left and top that keeps the index label clear of
                    // the picture; the picture is centred in the rest of the cell.
                    int insetLeft = 12;
                    int insetTop = 12;
                    checked
                    {
                        int areaWidth = e.CellBounds.Width - insetLeft;
                        checked
                        {
                            int areaHeight = e.CellBounds.Height - insetTop;
                            // maxImageSide is the largest side an image may take: with a 64-pixel cell
                            // size it is 64 - 12 - 4 = 48.
                            int maxImageSide = _cellSize - insetLeft - 4;
                            if (e.Value != null && e.Value is Image)
                            {
                                // Handled is set so the grid does not paint the cell again over
                                // this drawing.
                                e.Handled = true;
                                bool selected = (e.State & DataGridViewElementStates.Selected) == DataGridViewElementStates.Selected;
                                if (_startNewSelection)
                                {
                                    selected = false;
                                }
                                // During a drag, a selected cell shows the drag symbol stored
                                // under its offset from the minimum selection, for example cell
                                // (4, 6) with minimum (2, 5) uses key (2, 1). If no image is
                                // stored, the cell's own image is used.
                                if (_dragging && selected)
                                {
                                    Point key = new Point(e.ColumnIndex - _minSelectedCol, e.RowIndex - _minSelectedRow);
                                    if (_htDragSymbols.ContainsKey(key))
                                    {
                                        object value = _htDragSymbols[key];
                                        if (value != null && value is Image)
                                        {
                                            image = (Image)value;
                                        }
                                    }
                                }
                                if (image == null)
                                {
                                    image = (Image)e.Value;
                                }
                                int width;
                                int height;
                                // Images larger than maxImageSide on either side shrink with their aspect
                                // ratio kept: a 96x48 image with maxImageSide 48 becomes 48x24. Smaller
                                // images keep their size and are never enlarged.
                                if (image.Width > maxImageSide || image.Height > maxImageSide)
                                {
                                    if (image.Width > image.Height)
                                    {
                                        width = maxImageSide;
                                        height = checked((int)Math.Round((double)image.Height * ((double)maxImageSide / (double)image.Width)));
                                    }
                                    else if (image.Height > image.Width)
                                    {
                                        width = checked((int)Math.Round((double)image.Width * ((double)maxImageSide / (double)image.Height)));
                                        height = maxImageSide;
                                    }
                                    else
                                    {
                                        width = maxImageSide;
                                        height = maxImageSide;
                                    }
                                }
                                else
                                {
                                    width = image.Width;
                                    height = image.Height;
                                }
                                // The label is the row index followed by the column index with no
                                // separator, so row 3, column 12 shows as 312.
                                font = new Font(FontFamily.GenericSansSerif, 8f, FontStyle.Bold);
                                if (selected)
                                {
                                    solidBrush = new SolidBrush(Color.LightGreen);
                                }
                                else
                                {
                                    solidBrush = new SolidBrush(Color.Green);
                                }
                                // The image is centred in the area below and right of the inset:
                                // in a 64-pixel cell with a 24-pixel-high image, areaHeight is 52 and
                                // the top is 12 + 26 - 12 = 26.
                                int imageX = checked((int)Math.Round((double)insetLeft + (double)areaWidth / 2.0 - (double)width / 2.0));
                                int imageY = checked((int)Math.Round((double)insetTop + (double)areaHeight / 2.0 - (double)height / 2.0));
                                // The image is first drawn into a transparent bitmap the size of
                                // the cell, using coordinates relative to the cell, and that
                                // bitmap is then copied to the cell's top-left corner.
                                bitmap = new Bitmap(e.CellBounds.Width, e.CellBounds.Height);
                                graphics = Graphics.FromImage(bitmap);
                                int paintSelected;
                                // The selected background is painted only outside a drag; during a
                                // drag, selected cells are marked by the dark overlay instead.
                                if (selected && !_dragging)
                                {
                                    paintSelected = 1;
                                }
                                else
                                {
                                    paintSelected = 0;
                                }
                                e.PaintBackground(e.ClipBounds, paintSelected != 0);
                                // The order of drawing differs between the two branches. During a
                                // drag the label is drawn first and can be covered by the image,
                                // and a black fill at alpha 120 then darkens the whole cell.
                                // Otherwise the label is drawn last, on top of the image.
                                if (_dragging && selected)
                                {
                                    e.Graphics.DrawString(e.RowIndex.ToString() + e.ColumnIndex.ToString(), font, solidBrush, (float)e.CellBounds.Left, (float)e.CellBounds.Top);
                                    graphics.DrawImage(image, imageX, imageY, width, height);
                                    e.Graphics.DrawImage((Image)bitmap, e.CellBounds.Left, e.CellBounds.Top);
                                    e.Graphics.FillRectangle(new SolidBrush(Color.FromArgb(120, 0, 0, 0)), e.CellBounds);
                                }
                                else
                                {
                                    graphics.DrawImage(image, imageX, imageY, width, height);
                                    e.Graphics.DrawImage((Image)bitmap, e.CellBounds.Left, e.CellBounds.Top);
                                    e.Graphics.DrawString(e.RowIndex.ToString() + e.ColumnIndex.ToString(), font, solidBrush, (float)e.CellBounds.Left, (float)e.CellBounds.Top);
                                }
                            }
                            else
                            {
                                // Text-label cell: any value that is not an image is ignored, and
                                // only the index label is drawn, in white on the selection
                                // background or in black otherwise.
                                e.Handled = true;
                                bool selected = (e.State & DataGridViewElementStates.Selected) == DataGridViewElementStates.Selected;
                                if (_startNewSelection)
                                {
                                    selected = false;
                                }
                                font = new Font(FontFamily.GenericSansSerif, 8f);
                                if (selected && !_dragging)
                                {
                                    solidBrush = new SolidBrush(Color.White);
                                }
                                else
                                {
                                    solidBrush = new SolidBrush(Color.Black);
                                }
                                bitmap = new Bitmap(e.CellBounds.Width, e.CellBounds.Height);
                                graphics = Graphics.FromImage(bitmap);
                                int paintSelected;
                                if (selected && !_dragging)
                                {
                                    paintSelected = 1;
                                }
                                else
                                {
                                    paintSelected = 0;
                                }
                                e.PaintBackground(e.ClipBounds, paintSelected != 0);
                                if (_dragging && selected)
                                {
                                    e.Graphics.DrawString(e.RowIndex.ToString() + e.ColumnIndex.ToString(), font, solidBrush, (float)e.CellBounds.Left, (float)e.CellBounds.Top);
                                    // Here the image is drawn straight onto the grid's graphics,
                                    // so its position adds the cell's left and top to the centring
                                    // offset. The bitmap created above is not drawn in this
                                    // branch.
                                    if (_htDragSymbols != null)
                                    {
                                        Point key2 = new Point(e.ColumnIndex - _minSelectedCol, e.RowIndex - _minSelectedRow);
                                        if (_htDragSymbols.ContainsKey(key2))
                                        {
                                            object value2 = _htDragSymbols[key2];
                                            if (value2 != null && value2 is Image)
                                            {
                                                image = (Image)value2;
                                                int width2;
                                                int height2;
                                                if (image.Width > maxImageSide || image.Height > maxImageSide)
                                                {
                                                    if (image.Width > image.Height)
                                                    {
                                                        width2 = maxImageSide;
                                                        height2 = checked((int)Math.Round((double)image.Height * ((double)maxImageSide / (double)image.Width)));
                                                    }
                                                    else if (image.Height > image.Width)
                                                    {
                                                        width2 = checked((int)Math.Round((double)image.Width * ((double)maxImageSide / (double)image.Height)));
                                                        height2 = maxImageSide;
                                                    }
                                                    else
                                                    {
                                                        width2 = maxImageSide;
                                                        height2 = maxImageSide;
                                                    }
                                                }
                                                else
                                                {
                                                    width2 = image.Width;
                                                    height2 = image.Height;
                                                }
                                                int x = checked(e.CellBounds.Left + (int)Math.Round((double)insetLeft + (double)areaWidth / 2.0 - (double)width2 / 2.0));
                                                int y = checked(e.CellBounds.Top + (int)Math.Round((double)insetTop + (double)areaHeight / 2.0 - (double)height2 / 2.0));
                                                e.Graphics.DrawImage(image, x, y, width2, height2);
                                            }
                                        }
                                    }
                                    // Darkens the dragged cell even when it has no drag symbol, so
                                    // every selected cell looks the same during a drag.
                                    e.Graphics.FillRectangle(new SolidBrush(Color.FromArgb(120, 0, 0, 0)), e.CellBounds);
                                }
                                else
                                {
                                    // The bitmap holds nothing drawn at this point, so this step
                                    // leaves the cell's background showing.
                                    e.Graphics.DrawImage((Image)bitmap, e.CellBounds.Left, e.CellBounds.Top);
                                    e.Graphics.DrawString(e.RowIndex.ToString() + e.ColumnIndex.ToString(), font, solidBrush, (float)e.CellBounds.Left, (float)e.CellBounds.Top);
                                }
                            }
                        }
                    }
                }
            }
            catch (Exception projectError)
            {
                ProjectData.SetProjectError(projectError);
                Exception ex = projectError;
                GlobalFile.WriteToErrorLog(ex.ToString());
                ProjectData.ClearProjectError();
            }
            finally
            {
                // Only the reference is cleared because the image belongs to the cell value or to
                // the drag-symbol table and is not disposed here.
                image = null;
                if (font != null)
                {
                    font.Dispose();
                    font = null;
                }
                if (solidBrush != null)
                {
                    solidBrush.Dispose();
                    solidBrush = null;
                }
                if (bitmap != null)
                {
                    bitmap.Dispose();
                    bitmap = null;
                }
                if (graphics != null)
                {
                    graphics.Dispose();
                    graphics = null;
                }
            }
        }

        /// <summary>
        /// Empties the drag-symbol table, or creates it if it does not exist yet, so painting and
        /// addDragSymbol can use it afterwards.
        /// </summary>
        public void clearDragSymbols()
        {
            if (_htDragSymbols != null)
            {
                _htDragSymbols.Clear();
            }
            else
            {
                _htDragSymbols = new Hashtable();
            }
        }

        /// <summary>
        /// Keys are offsets from the minimum selected cell, so they must match the values later
        /// passed to setMinSelection. If a key is added twice, the first image is kept and the
        /// later one is ignored.
        /// </summary>
        public void addDragSymbol(Point key, Image item)
        {
            try
            {
                if (_htDragSymbols == null)
                {
                    _htDragSymbols = new Hashtable();
                }
                if (!_htDragSymbols.ContainsKey(key))
                {
                    _htDragSymbols.Add(key, item);
                }
            }
            catch (Exception projectError)
            {
                ProjectData.SetProjectError(projectError);
                Exception ex = projectError;
                GlobalFile.WriteToErrorLog(ex.ToString());
                ProjectData.ClearProjectError();
            }
        }

        /// <summary>
        /// Sets the origin that OnCellPainting subtracts from each cell's column and row to find
        /// its drag-symbol key.
        /// </summary>
        public void setMinSelection(int minCol, int minRow)
        {
            _minSelectedCol = minCol;
            _minSelectedRow = minRow;
        }

        /// <summary>
        /// Does nothing when the size is unchanged. Otherwise it resizes only the columns and rows
        /// that exist now; rows or columns added later keep their own size until the size changes
        /// again.
        /// </summary>
        public void setCellSize(int sz)
        {
            if (sz != _cellSize)
            {
                _cellSize = sz;
                checked
                {
                    int lastColumn = Columns.Count - 1;
                    for (int i = 0; i <= lastColumn; i++)
                    {
                        Columns[i].Width = _cellSize;
                    }
                    int lastRow = Rows.Count - 1;
                    for (int i = 0; i <= lastRow; i++)
                    {
                        Rows[i].Height = _cellSize;
                    }
                }
            }
        }

        /// <summary>
        /// Clears the selection and selects again the cells recorded by the last
        /// GetCellsToDragOrCopy. Coordinates outside the current grid are skipped, and any
        /// exception is swallowed without being logged.
        /// </summary>
        public void resetSelection()
        {
            try
            {
                ClearSelection();
                if (_dragDropCells != null && _dragDropCells.Count > 0)
                {
                    checked
                    {
                        int lastCell = _dragDropCells.Count - 1;
                        for (int i = 0; i <= lastCell; i++)
                        {
                            Point point = _dragDropCells[i];
                            int x = point.X;
                            point = _dragDropCells[i];
                            int y = point.Y;
                            if (x >= 0 && y >= 0 && x < ColumnCount && y < RowCount)
                            {
                                base[x, y].Selected = true;
                            }
                        }
                    }
                }
            }
            catch (Exception projectError)
            {
                ProjectData.SetProjectError(projectError);
                ProjectData.ClearProjectError();
            }
        }

        /// <summary>
        /// Records the current group and the coordinates of every selected cell, replacing the
        /// earlier record. It returns true only when at least one cell is selected. On an exception
        /// it logs the error and returns false, and the list may keep whatever cells were added
        /// before the failure.
        /// </summary>
        public bool GetCellsToDragOrCopy()
        {
            bool result = false;
            checked
            {
                try
                {
                    _dragDropGroup = _currentGroup;
                    if (_dragDropCells == null)
                    {
                        _dragDropCells = new List<Point>();
                    }
                    else
                    {
                        // The list is cleared even when nothing is selected, so a failed attempt
                        // never leaves an older drag's cells behind.
                        _dragDropCells.Clear();
                    }
                    if (SelectedCells != null && SelectedCells.Count > 0)
                    {
                        IEnumerator enumerator = default(IEnumerator);
                        try
                        {
                            enumerator = SelectedCells.GetEnumerator();
                            while (enumerator.MoveNext())
                            {
                                DataGridViewCell dataGridViewCell = (DataGridViewCell)enumerator.Current;
                                _dragDropCells.Add(new Point(dataGridViewCell.ColumnIndex, dataGridViewCell.RowIndex));
                            }
                        }
                        finally
                        {
                            if (enumerator is IDisposable)
                            {
                                (enumerator as IDisposable).Dispose();
                            }
                        }
                        result = true;
                    }
                }
                catch (Exception projectError)
                {
                    ProjectData.SetProjectError(projectError);
                    Exception ex = projectError;
                    result = false;
                    GlobalFile.WriteToErrorLog(ex.ToString());
                    ProjectData.ClearProjectError();
                }
                return result;
            }
        }

        /// <summary>
        /// Takes no arguments; handlers read the drag details from DragDropGroup and dragDropCells.
        /// </summary>
        public delegate void DragDropEndedEventHandler();
    }
}
