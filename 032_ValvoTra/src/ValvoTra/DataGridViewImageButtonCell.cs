/*
 * Adds a small 16-pixel button to the bottom-right corner of an image cell in a DataGridView, and
 * reports whether a mouse release landed on that button or elsewhere in the cell. Mouse moves and
 * leaving the cell set a hover flag, and a change to that flag invalidates the cell. The next
 * Paint reads the flag to choose a strong or faint highlight and opacity for the button. The
 * button bitmap is built once in a constructor and shared with clones. A mouse release raises
 * ImageOrButtonMouseUp with 0 for the button corner and 1 for the rest of the cell.
 */
using System.Windows.Forms;
using System.Drawing;
using System.Drawing.Imaging;
using System.Drawing.Drawing2D;
using System.Runtime.CompilerServices;

namespace ValvoTra
{
    public class DataGridViewImageButtonCell : DataGridViewImageCell
    {
        /// <summary>
        /// Handlers get the cell's mouse data plus a code that tells the button (0) from the rest
        /// of the cell (1).
        /// </summary>
        public delegate void ImageOrButtonMouseUpEventHandler(DataGridViewImageButtonCellMouseEventArgs e);

        public event ImageOrButtonMouseUpEventHandler ImageOrButtonMouseUp;

        /// <summary>
        /// Hover state that Paint reads; it is changed through MouseOverButton so that a repaint is
        /// requested.
        /// </summary>
        private bool _MouseOverButton;
        /// <summary>
        /// The 16x16 bitmap drawn as the button; clones hold the same instance.
        /// </summary>
        private Image _btn;

        private bool MouseOverButton
        {
            set
            {
                // Repaints only when the state flips, so repeated moves inside the same region
                // don't invalidate the cell again.
                if (value != _MouseOverButton)
                {
                    _MouseOverButton = value;
                    DataGridView.InvalidateCell(ColumnIndex, RowIndex);
                }
            }
            get
            {
                return _MouseOverButton;
            }
        }

        public DataGridViewImageButtonCell()
        {
            // With no image given, the button is a plain gray 16x16 square.
            _btn = new Bitmap(16, 16, PixelFormat.Format24bppRgb);
            Graphics g = Graphics.FromImage(_btn);
            g.Clear(Color.Gray);
            g.Dispose();
        }

        public DataGridViewImageButtonCell(Image img)
        {
            // 32bpp ARGB keeps the transparent pixels of img, and the image is scaled to 16x16
            // whatever its size.
            _btn = new Bitmap(16, 16, PixelFormat.Format32bppArgb);
            Graphics g = Graphics.FromImage(_btn);
            g.DrawImage(img, 0, 0, 16, 16);
            g.Dispose();
        }

        public override object Clone()
        {
            // base.Clone copies the cell's settings, then the button bitmap is assigned by
            // reference, so the copy and the original share one Image.
            DataGridViewImageButtonCell c = (DataGridViewImageButtonCell)base.Clone();
            c._btn = _btn;
            return c;
        }

        protected override void Paint(Graphics graphics, Rectangle clipBounds, Rectangle cellBounds, int rowIndex, DataGridViewElementStates elementState, object value, object formattedValue, string errorText, DataGridViewCellStyle cellStyle, DataGridViewAdvancedBorderStyle advancedBorderStyle, DataGridViewPaintParts paintParts)
        {
            // The base draws the cell's own image first, so the button ends up on top of it.
            base.Paint(graphics, clipBounds, cellBounds, rowIndex, elementState, RuntimeHelpers.GetObjectValue(value), RuntimeHelpers.GetObjectValue(formattedValue), errorText, cellStyle, advancedBorderStyle, paintParts);
            // 200 when hovered and 80 otherwise; it sets both the highlight fill and how far the
            // button image is faded below.
            int alpha;
            if (_MouseOverButton)
            {
                alpha = 200;
                Color fillcolor = Color.FromArgb(alpha, 123, 180, 217);
                Pen p = new Pen(Color.CadetBlue);

                // The box sits 2 pixels in from the cell's bottom-right corner; for example, Right
                // 100, Bottom 40 and a 16x16 button give a box at (82, 22).
                DrawRoundedRect(graphics, p, cellBounds.Right - _btn.Width - 2, cellBounds.Bottom - _btn.Height - 2, _btn.Width, _btn.Height, 4, fillcolor);
            }
            else
            {
                alpha = 80;
                Color fillcolor = Color.FromArgb(alpha, 123, 180, 217);
                Pen p = new Pen(Color.CadetBlue);
                DrawRoundedRect(graphics, p, cellBounds.Right - _btn.Width - 2, cellBounds.Bottom - _btn.Height - 2, _btn.Width, _btn.Height, 4, fillcolor);
            }

            // Identity matrix except for the alpha scale: hovered keeps 200/255 ≈ 0.78 of each
            // pixel's opacity, and idle keeps 80/255 ≈ 0.31.
            var matrixItems = new float[][] {
                new float[] { 1.0F,  0,  0,  0, 0},
                new float[] { 0,  1.0F,  0,  0, 0},
                new float[] { 0,  0,  1.0F,  0, 0},
                new float[] { 0,  0,  0,  (float)(alpha / 255.0), 0},    // [3][3] set translucency alpha
                new float[] { 0,  0,  0,  0, 1.0F}
            };

            var colorMatrix = new ColorMatrix(matrixItems);
            var imageAttributes = new ImageAttributes();

            imageAttributes.SetColorMatrix(
               colorMatrix,
               ColorMatrixFlag.Default,
               ColorAdjustType.Bitmap);

            // Same rectangle as the highlight box, so the image lands inside it.
            var rect = new Rectangle(cellBounds.Right - _btn.Width - 2, cellBounds.Bottom - _btn.Height - 2, _btn.Width, _btn.Height);
            graphics.DrawImage(_btn, rect, 0, 0, _btn.Width, _btn.Height, GraphicsUnit.Pixel, imageAttributes);
        }

        protected override void OnMouseUp(DataGridViewCellMouseEventArgs e)
        {
            // e.X and e.Y are relative to the cell, so only the uncut cell width and height are
            // needed to place the button corner.
            Rectangle rect = DataGridView.GetCellDisplayRectangle(ColumnIndex, RowIndex, false);
            
            // There is no upper bound: any point right of and below the button's top-left counts,
            // including the 2-pixel margin. For a 100x40 cell that is X ≥ 82 and Y ≥ 22.
            if ((e.X >= rect.Width - _btn.Width - 2) && (e.Y >= rect.Height - _btn.Height - 2))
            {
                // Raised only when a handler is attached.
                if (ImageOrButtonMouseUp != null)
                    ImageOrButtonMouseUp(new DataGridViewImageButtonCellMouseEventArgs(e, 0));
            }
            else
            {
                if (ImageOrButtonMouseUp != null)
                    ImageOrButtonMouseUp(new DataGridViewImageButtonCellMouseEventArgs(e, 1));
            }
         }

        protected override void OnMouseMove(DataGridViewCellMouseEventArgs e)
        {
            base.OnMouseMove(e);
            // Uses the same corner test as OnMouseUp, so the highlight matches the area that
            // reports 0.
            Rectangle rect = DataGridView.GetCellDisplayRectangle(ColumnIndex, RowIndex, false);
            // If the mouse is over the button, draw the button highlighted
            if ((e.X >= rect.Width - _btn.Width - 2) && (e.Y >= rect.Height - _btn.Height - 2))
            {
                MouseOverButton = true; 
            }
            else
            {
                MouseOverButton = false;
            }
        }

        protected override void OnMouseLeave(int rowIndex)
        {
            base.OnMouseLeave(rowIndex);
            // OnMouseMove stops firing once the pointer is outside the cell, so the highlight
            // would stay on without this.
            MouseOverButton = false;
        }

        private void DrawRoundedRect(System.Drawing.Graphics g, System.Drawing.Pen p, float x, float y, float width, float height, float radius, System.Drawing.Color fillcolor)
        {
            // The path runs clockwise from the top edge, with a quarter arc of diameter 2*radius
            // after each side; radius 4 gives 8x8 arc boxes in the corners.
            System.Drawing.Drawing2D.GraphicsPath pth = new GraphicsPath();

            pth.AddLine(x + radius, y, x + width - (radius * 2), y);
            pth.AddArc(x + width - (radius * 2), y, radius * 2, radius * 2, 270, 90);
            pth.AddLine(x + width, y + radius, x + width, y + height - (radius * 2));
            pth.AddArc(x + width - (radius * 2), y + height - (radius * 2), radius * 2, radius * 2, 0, 90);
            pth.AddLine(x + width - (radius * 2), y + height, x + radius, y + height);
            pth.AddArc(x, y + height - (radius * 2), radius * 2, radius * 2, 90, 90);
            pth.AddLine(x, y + height - (radius * 2), x, y + radius);
            pth.AddArc(x, y, radius * 2, radius * 2, 180, 90);
            pth.CloseFigure();

            // Paint always passes a color, so the box is filled each time; Color.Empty would give
            // an outline only.
            if (fillcolor != Color.Empty)
            {
                g.FillPath(new System.Drawing.SolidBrush(fillcolor), pth);
            }
            // The outline is drawn after the fill so the border isn't covered.
            g.DrawPath(p, pth);
            pth.Dispose();

        }
    }

    public partial class DataGridViewImageButtonCellMouseEventArgs : DataGridViewCellMouseEventArgs
    {
        private int _clickedObj;

        /// <summary>
        /// Read-only, so handlers can't change which region the release was reported for.
        /// </summary>
        public int ClickedObj
        {
            get { return _clickedObj; }
        }
    }
}
