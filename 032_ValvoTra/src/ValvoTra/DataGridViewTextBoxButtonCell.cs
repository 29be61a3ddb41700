/*
 * Overlays a 16-pixel button on the bottom-right corner of a text cell in a DataGridView, and
 * tells apart releases on the button and on the text area. Mouse moves and leaving the cell set a
 * hover flag, and a change to that flag invalidates the cell. The next Paint uses the flag to pick
 * the highlight strength and the button's opacity. The button bitmap is made once per constructed
 * cell and shared by its clones. TextOrButtonMouseUp reports 0 for the button corner and 1 for any
 * other point, using the event argument type of DataGridViewImageButtonCell.
 */
using System.Windows.Forms;
using System.Drawing;
using System.Drawing.Imaging;
using System.Drawing.Drawing2D;
using System.Runtime.CompilerServices;

namespace ValvoTra
{
    public class DataGridViewTextBoxButtonCell : DataGridViewTextBoxCell
    { 
        /// <summary>
        /// Reuses DataGridViewImageButtonCellMouseEventArgs, so handlers for both cell kinds read
        /// the same region code.
        /// </summary>
        public delegate void TextOrButtonMouseUpEventHandler(DataGridViewImageButtonCellMouseEventArgs e);

        public event TextOrButtonMouseUpEventHandler TextOrButtonMouseUp;

        /// <summary>
        /// Drives the highlight in Paint; set it through MouseOverButton so the cell gets
        /// invalidated.
        /// </summary>
        private bool _MouseOverButton;
        /// <summary>
        /// Button bitmap, always 16x16 from either constructor and shared with clones.
        /// </summary>
        private Image _btn;

        private bool MouseOverButton
        {
            set
            {
                // Skips invalidation when the state is unchanged, so each mouse move over the same
                // region costs no extra repaint.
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

        public DataGridViewTextBoxButtonCell()
        {
            // The default button is a solid gray square.
            _btn = new Bitmap(16, 16, PixelFormat.Format24bppRgb);
            Graphics g = Graphics.FromImage(_btn);
            g.Clear(Color.Gray);
            g.Dispose();
        }

        public DataGridViewTextBoxButtonCell(Image img)
        {
            // The alpha channel is kept, and any size of img is squeezed into 16x16.
            _btn = new Bitmap(16, 16, PixelFormat.Format32bppArgb);
            Graphics g = Graphics.FromImage(_btn);
            g.DrawImage(img, 0, 0, 16, 16);
            g.Dispose();
        }

        public override object Clone()
        {
            DataGridViewTextBoxButtonCell c = (DataGridViewTextBoxButtonCell)base.Clone();
            // Reference copy: both cells draw the same Image object.
            c._btn = _btn;
            return c;
        }

        protected override void Paint(Graphics graphics, Rectangle clipBounds, Rectangle cellBounds, int rowIndex, DataGridViewElementStates elementState, object value, object formattedValue, string errorText, DataGridViewCellStyle cellStyle, DataGridViewAdvancedBorderStyle advancedBorderStyle, DataGridViewPaintParts paintParts)
        {
            // Text and background are painted first, and the button is drawn over the bottom-right
            // of the text.
            base.Paint(graphics, clipBounds, cellBounds, rowIndex, elementState, RuntimeHelpers.GetObjectValue(value), RuntimeHelpers.GetObjectValue(formattedValue), errorText, cellStyle, advancedBorderStyle, paintParts);
            // 200 while hovered and 80 otherwise, used for the fill colour's alpha and the image
            // fade.
            int alpha;
            if (_MouseOverButton)
            {
                alpha = 200;
                Color fillcolor = Color.FromArgb(alpha, 123, 180, 217);
                Pen p = new Pen(Color.CadetBlue);

                // Box origin is Right − 18 and Bottom − 18; a cell ending at (150, 30) puts it at
                // (132, 12).
                DrawRoundedRect(graphics, p, cellBounds.Right - _btn.Width - 2, cellBounds.Bottom - _btn.Height - 2, _btn.Width, _btn.Height, 4, fillcolor);
            }
            else
            {
                alpha = 80;
                Color fillcolor = Color.FromArgb(alpha, 123, 180, 217);
                Pen p = new Pen(Color.CadetBlue);
                DrawRoundedRect(graphics, p, cellBounds.Right - _btn.Width - 2, cellBounds.Bottom - _btn.Height - 2, _btn.Width, _btn.Height, 4, fillcolor);
            }

            // Only the alpha diagonal differs from identity, so colours stay as they are and
            // opacity is scaled by alpha/255.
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

            // Matches the highlight box so the faded image sits exactly inside it.
            var rect = new Rectangle(cellBounds.Right - _btn.Width - 2, cellBounds.Bottom - _btn.Height - 2, _btn.Width, _btn.Height);
            graphics.DrawImage(_btn, rect, 0, 0, _btn.Width, _btn.Height, GraphicsUnit.Pixel, imageAttributes);
        }

        protected override void OnMouseUp(DataGridViewCellMouseEventArgs e)
        {
            Rectangle rect = DataGridView.GetCellDisplayRectangle(ColumnIndex, RowIndex, false);

            // The corner test is open-ended toward the right and bottom edges; for a 120x22 cell
            // it accepts X ≥ 102 and Y ≥ 4.
            if ((e.X >= rect.Width - _btn.Width - 2) && (e.Y >= rect.Height - _btn.Height - 2))
            {
                // Nothing is raised when no handler is attached.
                if (TextOrButtonMouseUp != null)
                    TextOrButtonMouseUp(new DataGridViewImageButtonCellMouseEventArgs(e, 0));
            }
            else
            {
                if (TextOrButtonMouseUp != null)
                    TextOrButtonMouseUp(new DataGridViewImageButtonCellMouseEventArgs(e, 1));
            }
        }

        protected override void OnMouseMove(DataGridViewCellMouseEventArgs e)
        {
            base.OnMouseMove(e);
            // Full, uncut cell size keeps this test the same as the one in OnMouseUp.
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
            // Clears the highlight, because no further move events arrive for this cell.
            MouseOverButton = false;
        }

        private void DrawRoundedRect(System.Drawing.Graphics g, System.Drawing.Pen p, float x, float y, float width, float height, float radius, System.Drawing.Color fillcolor)
        {
            // Four straight sides with quarter arcs between them, built clockwise starting on the
            // top edge; each arc spans a 2*radius box.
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

            // Paint's colour is never Color.Empty, so the fill always happens here.
            if (fillcolor != Color.Empty)
            {
                g.FillPath(new System.Drawing.SolidBrush(fillcolor), pth);
            }
            // Drawn last so the CadetBlue border stays visible over the fill.
            g.DrawPath(p, pth);
            pth.Dispose();

        }
    }
}
