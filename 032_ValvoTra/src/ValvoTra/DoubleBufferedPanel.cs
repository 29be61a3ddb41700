/*
 * Paints a stored image stretched over the whole panel, on top of a light gray and white
 * checkerboard, so transparent parts of the image show the checks. Double buffering and full
 * repaint on resize keep the scaled drawing from flickering. Setting an image does not itself
 * repaint the panel.
 */
using System;
using System.Drawing;
using System.Windows.Forms;
using System.Runtime.CompilerServices;
using System.Drawing.Drawing2D;
using Microsoft.VisualBasic.CompilerServices;

namespace ValvoTra
{
    public class DoubleBufferedPanel : Panel
    {
        private Image _image;

        public DoubleBufferedPanel()
        {
            DoubleBuffered = true;
            // UserPaint with AllPaintingInWmPaint sends all drawing through OnPaint, and
            // ResizeRedraw repaints everything on resize because the image is stretched to the
            // current size.
            SetStyle(ControlStyles.UserPaint | ControlStyles.ResizeRedraw | ControlStyles.AllPaintingInWmPaint | ControlStyles.DoubleBuffer, true);
            UpdateStyles();
        }

        /// <summary>
        /// Only stores the reference, so callers must Invalidate or Refresh to show the new image.
        /// </summary>
        public void SetImage(Image img)
        {
            _image = img;
        }

        public Image GetImage
        {
            get { return _image; }
        }

        protected override void OnPaint(PaintEventArgs e)
        {
            Bitmap bmp = null;
            Graphics g = null;
            TextureBrush checkBrush = null;
            SolidBrush b191 = null;
            Color c191;

            try
            {
                // With no image nothing is drawn, and the base OnPaint is not called.
                if (_image != null)
                {
                    c191 = Color.FromArgb(191, 191, 191);
                    b191 = new SolidBrush(c191);
                    // One 16x16 tile of four 8x8 squares, white at top-left and bottom-right and
                    // gray elsewhere, which tiles into the checkerboard.
                    bmp = new Bitmap(16, 16);
                    g = Graphics.FromImage(bmp);
                    g.FillRectangle(Brushes.White, 0, 0, 8, 8);
                    g.FillRectangle(b191, 0, 8, 8, 8);
                    g.FillRectangle(b191, 8, 0, 8, 8);
                    g.FillRectangle(Brushes.White, 8, 8, 8, 8);
                    checkBrush = new TextureBrush(bmp, WrapMode.Tile);
                    Graphics screen = e.Graphics;
                    screen.PixelOffsetMode = PixelOffsetMode.Half;
                    // Nearest-neighbor with half pixel offset keeps enlarged pixels as sharp
                    // blocks aligned to the panel edges.
                    screen.InterpolationMode = InterpolationMode.NearestNeighbor;
                    screen.FillRectangle(checkBrush, 0, 0, Width, Height);
                    screen.DrawImage(_image, 0, 0, Width, Height);
                    screen = null;
                }
            }
            catch (Exception ex)
            {
                // Any drawing error is recorded and cleared at once, so a failed paint is silently
                // skipped.
                ProjectData.SetProjectError(ex);
                ProjectData.ClearProjectError();
            }
            finally
            {
                // The temporary bitmap, graphics and brushes are released on every paint, while
                // e.Graphics belongs to the caller and is left open.
                if (bmp != null)
                {
                    bmp.Dispose();
                    bmp = null;
                }
                if (g != null)
                {
                    g.Dispose();
                    g = null;
                }
                if (checkBrush != null)
                {
                    checkBrush.Dispose();
                    checkBrush = null;
                }
                if (b191 != null)
                {
                    b191.Dispose();
                    b191 = null;
                }
            }
        }
    }
}
