/*
 * Draws finished rectangles, ellipses and lines onto the working image through _imgGraphics. The
 * fill brush is solid, gradient, hatch or an image file, chosen from the texture combo box. The
 * file also holds the rectangle helpers and a GDI flood fill that the painting code relies on.
 * When _zoomfactor is above 1, mouse points go through NormalizePoint and are divided by the zoom
 * so the shape lands on the unzoomed image; RefreshZoomedImage then brings the zoomed view up to
 * date. The shape and line methods invalidate the picture afterwards and, like the flood fill, set
 * both the form's _changeFlag and the global change flag. The two toolbar handlers switch tools:
 * they close any open polygon, selection or text mode, swap the stored tool settings, and then set
 * the new tool, cursor and enabled option groups.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Windows.Forms;
using Microsoft.VisualBasic;
using Drawing2D = System.Drawing.Drawing2D;

namespace ValvoTra
{
    public partial class frmLanneTecPaint
    {

        /// <summary>
        /// Draws the rectangle spanned by _startPoint and _endPoint in one of three modes: outline
        /// only, fill plus outline, or fill without outline. lineWidth and the two colours come
        /// from the caller. The fill brush is picked from cmbTexture's index rather than from cg.
        /// </summary>
        private void DrawRectangle(int lineWidth, Color primColor, Color secColor, LanneTecPaint.PaintMode mode, LanneTecPaint.ColorGradient cg)
        {
            // At zoom 1 the raw mouse points are used as they are; only the zoomed branch below
            // passes them through NormalizePoint first.
            Rectangle rect = GetRectangleFromPoints(_startPoint, _endPoint);
            // Integer division truncates here, unlike DrawEllipse, which rounds. At zoom 3 a
            // normalized point (10, 7) becomes (3, 2).
            if (_zoomfactor > 1)
            {
                Point p1 = NormalizePoint(_startPoint);
                Point p2 = NormalizePoint(_endPoint);
                p1.X = p1.X / _zoomfactor;
                p1.Y = p1.Y /  _zoomfactor;
                p2.X = p2.X / _zoomfactor;
                p2.Y = p2.Y / _zoomfactor;
                rect = GetRectangleFromPoints(p1, p2);
            }
            // A click without a drag, or a drag that shrinks to zero after dividing by the zoom,
            // gives a zero width or height; in that case nothing is drawn and the change flags
            // stay untouched.
            if (rect.Width > 0 && rect.Height > 0)
            {
                switch (mode)
                {
                    case LanneTecPaint.PaintMode.BorderOnly:
                        _imgGraphics.DrawRectangle(new Pen(primColor, lineWidth), rect);
                        if (_zoomfactor > 1)
                        {
                            RefreshZoomedImage();
                        }
                        break;
                    case LanneTecPaint.PaintMode.BorderWithFilling:
                        // Layout of cmbTexture's indexes as this code reads them: 0 or none
                        // selected means solid, 1 to 4 are the four linear gradients, the last
                        // item is an image texture, and everything else is a hatch pattern.
                        int texture = cmbTexture.SelectedIndex;
                        // In border-with-filling mode the solid fill uses secColor, so the
                        // primColor outline drawn afterwards stays visible against it.
                        if (texture <= 0)
                        {
                            //solid
                            _imgGraphics.FillRectangle(new SolidBrush(secColor), rect);
                        }
                        else if (texture == 1)
                        {
                            //horizontal
                            Drawing2D.LinearGradientBrush lgb = new Drawing2D.LinearGradientBrush(rect, primColor, secColor, Drawing2D.LinearGradientMode.Horizontal);
                            // The brush is built from rect itself, so the gradient runs exactly
                            // once from edge to edge; the wrap mode only matters if the brush were
                            // used outside that rectangle.
                            lgb.WrapMode = Drawing2D.WrapMode.TileFlipX;
                            _imgGraphics.FillRectangle(lgb, rect);
                            lgb.Dispose();
                            lgb = null;
                        }
                        else if (texture == 2)
                        {
                            //vertical
                            Drawing2D.LinearGradientBrush lgb = new Drawing2D.LinearGradientBrush(rect, primColor, secColor, Drawing2D.LinearGradientMode.Vertical);
                            lgb.WrapMode = Drawing2D.WrapMode.TileFlipX;
                            _imgGraphics.FillRectangle(lgb, rect);
                            lgb.Dispose();
                            lgb = null;
                        }
                        else if (texture == 3)
                        {
                            //forward diagonal
                            Drawing2D.LinearGradientBrush lgb = new Drawing2D.LinearGradientBrush(rect, primColor, secColor, Drawing2D.LinearGradientMode.ForwardDiagonal);
                            // The diagonal gradients flip in both directions for tiling, while the
                            // horizontal and vertical ones set TileFlipX.
                            lgb.WrapMode = Drawing2D.WrapMode.TileFlipXY;
                            _imgGraphics.FillRectangle(lgb, rect);
                            lgb.Dispose();
                            lgb = null;
                        }
                        else if (texture == 4)
                        {
                            //backward diagonal
                            Drawing2D.LinearGradientBrush lgb = new Drawing2D.LinearGradientBrush(rect, primColor, secColor, Drawing2D.LinearGradientMode.BackwardDiagonal);
                            lgb.WrapMode = Drawing2D.WrapMode.TileFlipXY;
                            _imgGraphics.FillRectangle(lgb, rect);
                            lgb.Dispose();
                            lgb = null;
                        }
                        else if (texture == cmbTexture.Items.Count - 1)
                        {
                            // Image Texture
                            if (cmbImageTexture.SelectedIndex >= 0 && cmbImageTexture.SelectedIndex <= _ImageTextures.Count - 1)
                            {
                                // Is the file there?
                                if (System.IO.File.Exists(_ImageTextures[cmbImageTexture.SelectedIndex]))
                                {
                                    // The image is loaded again on every draw and disposed
                                    // straight after the fill. Because of the surrounding checks,
                                    // a selection out of range or a file that does not exist skips
                                    // the fill without any message.
                                    try
                                    {
                                        // Passing true asks the loader to apply any embedded
                                        // colour management of the image file.
                                        Image img = Image.FromFile(_ImageTextures[cmbImageTexture.SelectedIndex], true);
                                        TextureBrush tb = new TextureBrush(img);
                                        _imgGraphics.FillRectangle(tb, rect);
                                        tb.Dispose();
                                        tb = null;
                                        img.Dispose();
                                        img = null;
                                    }
                                    catch (Exception ex)
                                    {
                                        // A file that exists but cannot be decoded is only logged.
                                        // The outline below is still drawn, so the user gets an
                                        // unfilled border.
                                        GlobalFile.WriteToErrorLog(ex.ToString());
                                    }
                                }
                            }
                        }
                        else
                        {
                            // Hatch items start at index 5, so index 5 maps to HatchStyle value 0,
                            // index 6 to value 1, and so on.
                            HatchBrush hb;
                            try
                            {
                                hb = new HatchBrush((Drawing2D.HatchStyle)(cmbTexture.SelectedIndex - 5), primColor, secColor);
                            }
                            catch (Exception)
                            {
                                // If the computed value is not accepted as a hatch style, the fill
                                // falls back to HatchStyle.Horizontal instead of stopping the
                                // draw.
                                hb = new HatchBrush(Drawing2D.HatchStyle.Horizontal, primColor, secColor);
                            }
                            _imgGraphics.FillRectangle(hb, rect);
                            hb.Dispose();
                            hb = null;
                        }
                        // The outline goes on after the fill so the fill cannot cover it.
                        _imgGraphics.DrawRectangle(new Pen(primColor, lineWidth), rect);
                        if (_zoomfactor > 1)
                        {
                            RefreshZoomedImage();
                        }
                        break;
                    // Full fill paints only the interior, with no outline, and uses primColor for
                    // the solid case.
                    case LanneTecPaint.PaintMode.FullFill:
                        int fulltexture = cmbTexture.SelectedIndex;
                        if (fulltexture <= 0)
                        {
                            _imgGraphics.FillRectangle(new SolidBrush(primColor), rect);
                        }
                        else if (fulltexture == 1)
                        {
                            //horizontal
                            Drawing2D.LinearGradientBrush lgb = new Drawing2D.LinearGradientBrush(rect, primColor, secColor, Drawing2D.LinearGradientMode.Horizontal);
                            lgb.WrapMode = Drawing2D.WrapMode.TileFlipX;
                            _imgGraphics.FillRectangle(lgb, rect);
                            lgb.Dispose();
                            lgb = null;
                        }
                        else if (fulltexture == 2)
                        {
                            //vertical
                            Drawing2D.LinearGradientBrush lgb = new Drawing2D.LinearGradientBrush(rect, primColor, secColor, Drawing2D.LinearGradientMode.Vertical);
                            lgb.WrapMode = Drawing2D.WrapMode.TileFlipX;
                            _imgGraphics.FillRectangle(lgb, rect);
                            lgb.Dispose();
                            lgb = null;
                        }
                        else if (fulltexture == 3)
                        {
                            //forward diagonal
                            Drawing2D.LinearGradientBrush lgb = new Drawing2D.LinearGradientBrush(rect, primColor, secColor, Drawing2D.LinearGradientMode.ForwardDiagonal);
                            lgb.WrapMode = Drawing2D.WrapMode.TileFlipXY;
                            _imgGraphics.FillRectangle(lgb, rect);
                            lgb.Dispose();
                            lgb = null;
                        }
                        else if (fulltexture == 4)
                        {
                            //backward diagonal
                            Drawing2D.LinearGradientBrush lgb = new Drawing2D.LinearGradientBrush(rect, primColor, secColor, Drawing2D.LinearGradientMode.BackwardDiagonal);
                            lgb.WrapMode = Drawing2D.WrapMode.TileFlipXY;
                            _imgGraphics.FillRectangle(lgb, rect);
                            lgb.Dispose();
                            lgb = null;
                        }
                        else if (fulltexture == cmbTexture.Items.Count - 1)
                        {
                            // Image Texture
                            if (cmbImageTexture.SelectedIndex >= 0 && cmbImageTexture.SelectedIndex <= _ImageTextures.Count - 1)
                            {
                                // Is the file there?
                                if (System.IO.File.Exists(_ImageTextures[cmbImageTexture.SelectedIndex]))
                                {
                                    try
                                    {
                                        Image img = Image.FromFile(_ImageTextures[cmbImageTexture.SelectedIndex], true);
                                        TextureBrush tb = new TextureBrush(img);
                                        _imgGraphics.FillRectangle(tb, rect);
                                        tb.Dispose();
                                        tb = null;
                                        img.Dispose();
                                        img = null;
                                    }
                                    catch (Exception ex)
                                    {
                                        GlobalFile.WriteToErrorLog(ex.ToString());
                                    }
                                }
                            }
                        }
                        else
                        {
                            HatchBrush hb;
                            try
                            {
                                hb = new HatchBrush((Drawing2D.HatchStyle)(cmbTexture.SelectedIndex - 5), primColor, secColor);
                            }
                            catch (Exception)
                            {
                                hb = new HatchBrush(Drawing2D.HatchStyle.Horizontal, primColor, secColor);
                            }
                            _imgGraphics.FillRectangle(hb, rect);
                            hb.Dispose();
                            hb = null;
                        }
                        // The zoomed view is rebuilt only when zoom is active, because at zoom 1
                        // the picture invalidation below is enough.
                        if (_zoomfactor > 1)
                        {
                            RefreshZoomedImage();
                        }
                        break;
                }
                // Invalidate(false) repaints the control without its child controls. The zoomed
                // control is repainted only if one exists.
                _pic.MyPicture.Invalidate(false);
                if (_zoomedImg != null)
                {
                    _zoomedImg.Invalidate(false);
                }
                // Both the form's own flag and the global flag are set, so either can report
                // unsaved changes.
                _changeFlag = true;
                GlobalFile.SetChangeFlag(true);
            }
        }

        /// <summary>
        /// Draws a preview segment of a polygon that is still being built. It uses
        /// ControlPaint.DrawReversibleLine, which paints an inverted line in screen coordinates, so
        /// drawing the same segment a second time erases it. The width and colour passed in are not
        /// used for this preview.
        /// </summary>
        private void DrawTemporaryPolygonLine(int linewidth, Color linecolor, Point p1, Point p2)
        {
            // Only zoom 1, or zoom above 1 with _zoomedGraphics available, draws anything; any
            // other state leaves the preview out.
            int zoom = _zoomfactor;
            if (zoom == 1)
            {
                ControlPaint.DrawReversibleLine(p1, p2, Color.Black);
            }
            else if (zoom > 1 && _zoomedGraphics != null)
            {
                // The points are normalized and then divided by the zoom with rounding. At zoom 4,
                // x = 10 gives round(2.5), which is 2 under .NET's default round-half-to-even.
                p1 = NormalizePoint(p1);
                p2 = NormalizePoint(p2);

                p1.X = (int)Math.Round((double)p1.X / (double)_zoomfactor);
                p1.Y = (int)Math.Round((double)p1.Y / (double)_zoomfactor);

                p2.X = (int)Math.Round((double)p2.X / (double)_zoomfactor);
                p2.Y = (int)Math.Round((double)p2.Y / (double)_zoomfactor);

                ControlPaint.DrawReversibleLine(p1, p2, Color.Black);
            }
        }

        /// <summary>
        /// Draws a permanent line segment onto the working image. It is used wherever one segment
        /// at a time is committed, so the change flags are set on every call that draws.
        /// </summary>
        private void DrawLine(int lineWidth, Color lineColor, Point p1, Point p2)
        {
            int zoom = _zoomfactor;
            if (zoom == 1)
            {
                Pen p = new Pen(lineColor, lineWidth);
                // Antialiasing is switched off before drawing so the line pixels keep the exact
                // pen colour. The setting stays on _imgGraphics after this call.
                _imgGraphics.SmoothingMode = Drawing2D.SmoothingMode.None;
                _imgGraphics.DrawLine(p, p1, p2);
                _pic.MyPicture.Invalidate(false);

                _changeFlag = true;
                GlobalFile.SetChangeFlag(true);
            }
            else if (zoom > 1 && _zoomedGraphics != null)
            {
                // The points are converted to image coordinates with rounding, in the same way as
                // the preview in DrawTemporaryPolygonLine, so a committed segment matches its
                // preview.
                Point cp1 = NormalizePoint(p1);
                Point cp2 = NormalizePoint(p2);

                cp1.X = (int)Math.Round((double)cp1.X / (double)_zoomfactor);
                cp1.Y = (int)Math.Round((double)cp1.Y / (double)_zoomfactor);

                cp2.X = (int)Math.Round((double)cp2.X / (double)_zoomfactor);
                cp2.Y = (int)Math.Round((double)cp2.Y / (double)_zoomfactor);

                Pen p = new Pen(lineColor, lineWidth);
                _imgGraphics.SmoothingMode = Drawing2D.SmoothingMode.None;
                _imgGraphics.DrawLine(p, cp1, cp2);
                _pic.MyPicture.Invalidate(false);

                // The line is drawn on the unzoomed image, so the zoomed copy has to be rebuilt
                // for it to appear there.
                RefreshZoomedImage();

                _changeFlag = true;
                GlobalFile.SetChangeFlag(true);
            }
        }

        /// <summary>
        /// Works like DrawRectangle, but fills and outlines an ellipse inscribed in the dragged
        /// rectangle. In this method both the border-with-filling and the full-fill solid cases use
        /// secColor.
        /// </summary>
        private void DrawEllipse(int lineWidth, Color primColor, Color secColor, LanneTecPaint.PaintMode mode, LanneTecPaint.ColorGradient cg)
        {
            // Here both points are normalized even at zoom 1. The rectangle is scaled with
            // rounding after it is built. At zoom 3, a rectangle with X 10 and Width 8 becomes X 3
            // and Width 3.
            Rectangle rect = GetRectangleFromPoints(NormalizePoint(_startPoint), NormalizePoint(_endPoint));
            if (_zoomfactor > 1)
            {
                rect.X = (int)Math.Round((double)rect.X / (double)_zoomfactor);
                rect.Y = (int)Math.Round((double)rect.Y / (double)_zoomfactor);
                rect.Width = (int)Math.Round((double)rect.Width / (double)_zoomfactor);
                rect.Height = (int)Math.Round((double)rect.Height / (double)_zoomfactor);
            }
            if (rect.Width > 0 && rect.Height > 0)
            {
                switch (mode)
                {
                    case LanneTecPaint.PaintMode.BorderOnly:
                        _imgGraphics.DrawEllipse(new Pen(primColor, lineWidth), rect);
                        if (_zoomfactor > 1)
                        {
                            RefreshZoomedImage();
                        }
                        break;
                    case LanneTecPaint.PaintMode.BorderWithFilling:
                        int texture = cmbTexture.SelectedIndex;
                        if (texture <= 0)
                        {
                            _imgGraphics.FillEllipse(new SolidBrush(secColor), rect);
                        }
                        else if (texture == 1)
                        {
                            //horizontal
                            Drawing2D.LinearGradientBrush lgb = new Drawing2D.LinearGradientBrush(rect, primColor, secColor, Drawing2D.LinearGradientMode.Horizontal);
                            // The ellipse gradients keep the brush's default wrap mode, because
                            // the brush covers rect exactly and the ellipse lies inside it.
                            _imgGraphics.FillEllipse(lgb, rect);
                            lgb.Dispose();
                            lgb = null;
                        }
                        else if (texture == 2)
                        {
                            //vertical
                            Drawing2D.LinearGradientBrush lgb = new Drawing2D.LinearGradientBrush(rect, primColor, secColor, Drawing2D.LinearGradientMode.Vertical);
                            _imgGraphics.FillEllipse(lgb, rect);
                            lgb.Dispose();
                            lgb = null;
                        }
                        else if (texture == 3)
                        {
                            //forward diagonal
                            Drawing2D.LinearGradientBrush lgb = new Drawing2D.LinearGradientBrush(rect, primColor, secColor, Drawing2D.LinearGradientMode.ForwardDiagonal);
                            _imgGraphics.FillEllipse(lgb, rect);
                            lgb.Dispose();
                            lgb = null;
                        }
                        else if (texture == 4)
                        {
                            //backward diagonal
                            Drawing2D.LinearGradientBrush lgb = new Drawing2D.LinearGradientBrush(rect, primColor, secColor, Drawing2D.LinearGradientMode.BackwardDiagonal);
                            _imgGraphics.FillEllipse(lgb, rect);
                            lgb.Dispose();
                            lgb = null;
                        }
                        else if (texture == cmbTexture.Items.Count - 1)
                        {
                            // Image Texture
                            if (cmbImageTexture.SelectedIndex >= 0 && cmbImageTexture.SelectedIndex <= _ImageTextures.Count - 1)
                            {
                                // Is the file there?
                                if (System.IO.File.Exists(_ImageTextures[cmbImageTexture.SelectedIndex]))
                                {
                                    try
                                    {
                                        Image img = Image.FromFile(_ImageTextures[cmbImageTexture.SelectedIndex], true);
                                        TextureBrush tb = new TextureBrush(img);
                                        _imgGraphics.FillEllipse(tb, rect);
                                        tb.Dispose();
                                        tb = null;
                                        img.Dispose();
                                        img = null;
                                    }
                                    catch (Exception ex)
                                    {
                                        GlobalFile.WriteToErrorLog(ex.ToString());
                                    }
                                }
                            }
                        }
                        else
                        {
                            HatchBrush hb;
                            try
                            {
                                hb = new HatchBrush((Drawing2D.HatchStyle)(cmbTexture.SelectedIndex - 5), primColor, secColor);
                            }
                            catch (Exception)
                            {
                                hb = new HatchBrush(Drawing2D.HatchStyle.Horizontal, primColor, secColor);
                            }
                            _imgGraphics.FillEllipse(hb, rect);
                            hb.Dispose();
                            hb = null;
                        }
                        // As with the rectangle, the outline comes after the fill so it stays on
                        // top.
                        _imgGraphics.DrawEllipse(new Pen(primColor, lineWidth), rect);
                        if (_zoomfactor > 1)
                        {
                            RefreshZoomedImage();
                        }
                        break;
                    case LanneTecPaint.PaintMode.FullFill:
                        // Full fill draws no outline. A missing or unreadable texture file
                        // therefore leaves the ellipse completely undrawn.
                        int fulltexture = cmbTexture.SelectedIndex;
                        if (fulltexture <= 0)
                        {
                            _imgGraphics.FillEllipse(new SolidBrush(secColor), rect);
                        }
                        else if (fulltexture == 1)
                        {
                            //horizontal
                            Drawing2D.LinearGradientBrush lgb = new Drawing2D.LinearGradientBrush(rect, primColor, secColor, Drawing2D.LinearGradientMode.Horizontal);
                            _imgGraphics.FillEllipse(lgb, rect);
                            lgb.Dispose();
                            lgb = null;
                        }
                        else if (fulltexture == 2)
                        {
                            //vertical
                            Drawing2D.LinearGradientBrush lgb = new Drawing2D.LinearGradientBrush(rect, primColor, secColor, Drawing2D.LinearGradientMode.Vertical);
                            _imgGraphics.FillEllipse(lgb, rect);
                            lgb.Dispose();
                            lgb = null;
                        }
                        else if (fulltexture == 3)
                        {
                            //forward diagonal
                            Drawing2D.LinearGradientBrush lgb = new Drawing2D.LinearGradientBrush(rect, primColor, secColor, Drawing2D.LinearGradientMode.ForwardDiagonal);
                            _imgGraphics.FillEllipse(lgb, rect);
                            lgb.Dispose();
                            lgb = null;
                        }
                        else if (fulltexture == 4)
                        {
                            //backward diagonal
                            Drawing2D.LinearGradientBrush lgb = new Drawing2D.LinearGradientBrush(rect, primColor, secColor, Drawing2D.LinearGradientMode.BackwardDiagonal);
                            _imgGraphics.FillEllipse(lgb, rect);
                            lgb.Dispose();
                            lgb = null;
                        }
                        else if (fulltexture == cmbTexture.Items.Count - 1)
                        {
                            // Image Texture
                            if (cmbImageTexture.SelectedIndex >= 0 && cmbImageTexture.SelectedIndex <= _ImageTextures.Count - 1)
                            {
                                // Is the file there?
                                if (System.IO.File.Exists(_ImageTextures[cmbImageTexture.SelectedIndex]))
                                {
                                    try
                                    {
                                        Image img = Image.FromFile(_ImageTextures[cmbImageTexture.SelectedIndex], true);
                                        TextureBrush tb = new TextureBrush(img);
                                        _imgGraphics.FillEllipse(tb, rect);
                                        tb.Dispose();
                                        tb = null;
                                        img.Dispose();
                                        img = null;
                                    }
                                    catch (Exception ex)
                                    {
                                        GlobalFile.WriteToErrorLog(ex.ToString());
                                    }
                                }
                            }
                        }
                        else
                        {
                            HatchBrush hb;
                            try
                            {
                                hb = new HatchBrush((Drawing2D.HatchStyle)(cmbTexture.SelectedIndex - 5), primColor, secColor);
                            }
                            catch (Exception)
                            {
                                hb = new HatchBrush(Drawing2D.HatchStyle.Horizontal, primColor, secColor);
                            }
                            _imgGraphics.FillEllipse(hb, rect);
                            hb.Dispose();
                            hb = null;
                        }
                        if (_zoomfactor > 1)
                        {
                            RefreshZoomedImage();
                        }
                        break;
                }
                // Both views are repainted after every mode, including outline only.
                _pic.MyPicture.Invalidate(false);
                if (_zoomedImg != null)
                {
                    _zoomedImg.Invalidate(false);
                }
                _changeFlag = true;
                GlobalFile.SetChangeFlag(true);
            }
        }
                                                   
        /// <summary>
        /// Builds the rectangle between two opposite corners in either order. It gives the same
        /// result as GetRectangleFromPoints, including when the two points share an X or a Y.
        /// </summary>
        private Rectangle GetRectangleFromPoints_original(Point p1, Point p2)
        {
            int left, width;
            // The smaller X becomes the left edge and the difference becomes the width, so the
            // width is never negative.
            if ((p1.X - p2.X) > 0)
            {
                left = p2.X;
                width = (p1.X - p2.X);
            }
            else
            {
                left = p1.X;
                width = (p2.X - p1.X);
            }

            int top, height;
            if ((p1.Y - p2.Y) > 0)
            {
                top = p2.Y;
                height = (p1.Y - p2.Y);
            }
            else
            {
                top = p1.Y;
                height = (p2.Y - p1.Y);
            }
            // For p1 = (50, 20) and p2 = (10, 40), the result has left 10, top 20, width 40 and
            // height 20.
            return new Rectangle(left, top, width, height);
        }

        /// <summary>
        /// Returns a normalized rectangle for any drag direction, based on the signed offset from
        /// p1 to p2. The callers test Width and Height for zero to reject empty drags.
        /// </summary>
        private Rectangle GetRectangleFromPoints(Point p1, Point p2)
        {
            // Alternative method to find the top left point and the width and height

            Size s = new Size(p1);
            // finalPoint holds the signed offset p2 minus p1. For p1 = (50, 20) and p2 = (10, 40)
            // it is (-40, 20).
            Point finalPoint = Point.Subtract(p2, s);

            int left;
            // A positive offset means p1 is the left point. A zero or negative offset picks p2,
            // which gives the same value when the two are equal.
            if (finalPoint.X > 0)
            {
                left = p1.X;
            }
            else
            {
                left = p2.X;
            }
            int top;
            if (finalPoint.Y > 0)
            {
                top = p1.Y;
            }
            else
            {
                top = p2.Y;
            }
            // The absolute offsets give the size. The example above becomes left 10, top 20, width
            // 40, height 20.
            int width = Math.Abs(finalPoint.X);
            int height = Math.Abs(finalPoint.Y);

            return new Rectangle(left, top, width, height);
        }

        /// <summary>
        /// Returns the bounding box of a polygon's points, found by tracking the smallest and
        /// largest X and Y.
        /// </summary>
        private Rectangle GetRectangleFromPolygon(List<Point> pts)
        {
            // Minimums start at int.MaxValue and maximums at int.MinValue, so the first point
            // always replaces all four.
            int minX = int.MaxValue;
            int minY = int.MaxValue;

            int maxX = int.MinValue;
            int maxY = int.MinValue;

            foreach(Point pt in pts)
            {
                if (pt.X < minX)
                {
                    minX = pt.X;
                }
                if (pt.Y < minY)
                {
                    minY = pt.Y;
                }
                if (pt.X > maxX)
                {
                    maxX = pt.X;
                }
                if (pt.Y > maxY)
                {
                    maxY = pt.Y;
                }
            }
            // FromLTRB sets the width to right minus left. Points (2, 8), (5, 3) and (4, 9) give
            // left 2, top 3, width 3, height 6, so the outermost pixel column and row lie on the
            // right and bottom edges.
            return Rectangle.FromLTRB(minX, minY, maxX, maxY);
        }

        /// <summary>
        /// Array version of the same bounding-box search, so callers holding a Point[] do not need
        /// to convert it to a list.
        /// </summary>
        private Rectangle GetRectangleFromPolygon(Point[] pts)
        {
            int minX = int.MaxValue;
            int minY = int.MaxValue;

            int maxX = int.MinValue;
            int maxY = int.MinValue;

            foreach (Point pt in pts)
            {
                if (pt.X < minX)
                {
                    minX = pt.X;
                }
                if (pt.Y < minY)
                {
                    minY = pt.Y;
                }
                if (pt.X > maxX)
                {
                    maxX = pt.X;
                }
                if (pt.Y > maxY)
                {
                    maxY = pt.Y;
                }
            }
            return Rectangle.FromLTRB(minX, minY, maxX, maxY);
        }

        /// <summary>
        /// Fills the contiguous area around Pt that shares the colour of the pixel at Pt, using
        /// GDI's ExtFloodFill. The bitmap is copied into a 24-bit DIB section, filled there, and
        /// then replaced through the ref parameter with a new Bitmap built from that DIB. The
        /// caller therefore receives a different Bitmap object.
        /// </summary>
        public void FloodFill(ref Bitmap mbmp, Color col, Point Pt)
        {
            try
            {
                // A null bitmap is skipped without any change or flag.
                if (mbmp != null)
                {
                    // Memory DCs
                    IntPtr MemDC1 = CreateCompatibleDC(IntPtr.Zero);
                    // Two memory DCs are used: one holds the source bitmap and the other the DIB
                    // section that the fill works on.
                    IntPtr MemDC2 = CreateCompatibleDC(IntPtr.Zero);

                    // BMPinfo
                    BITMAPINFOHEADER Bmpinfo = new BITMAPINFOHEADER();
                    // With a positive biHeight, the DIB is stored bottom-up. The 24-bit format
                    // drops any alpha channel from the source bitmap.
                    Bmpinfo.biBitCount = 24;
                    Bmpinfo.biHeight = mbmp.Height;
                    Bmpinfo.biSize = System.Runtime.InteropServices.Marshal.SizeOf(Bmpinfo);
                    Bmpinfo.biWidth = mbmp.Width;
                    Bmpinfo.biPlanes = 1;

                    // Extracting HBITMAP from Bitmap 
                    IntPtr Hbmp = mbmp.GetHbitmap();

                    // Selecting mbmp in MemoryDC1
                    IntPtr Ptr1 = SelectObject(MemDC1, Hbmp);

                    // Creating DIBSection for MemDC2
                    IntPtr pixptr = new IntPtr();
                    // pixptr receives the address of the DIB's pixel memory. The DIB section must
                    // be selected into MemDC2 before the copy and the fill can draw into it.
                    IntPtr DibSec = CreateDIBSection(MemDC2, ref Bmpinfo, 0, ref pixptr, 0, 0);
                    IntPtr Ptr2 = SelectObject(MemDC2, DibSec);

                    // Copying from MemDC1 to MemDC2 DibSection
                    BitBlt(MemDC2, 0, 0, mbmp.Width, mbmp.Height, MemDC1, 0, 0, SRCCOPY);
                    // GdiFlush makes GDI finish the batched BitBlt before the DIB's pixels are
                    // read or filled.
                    GdiFlush();

                    // Creating the Color st.Brush and selecting it in MemDC2
                    IntPtr brush = CreateSolidBrush(ColorTranslator.ToOle(col));
                    // ExtFloodFill paints with the brush currently selected into the DC, which is
                    // why the brush is selected here. ToOle turns the colour into a GDI COLORREF.
                    IntPtr Ptr3 = SelectObject(MemDC2, brush);

                    // Using ExtFloodFill API
                    ExtFloodFill(MemDC2, Pt.X, Pt.Y, GetPixel(MemDC2, Pt.X, Pt.Y), 1);

                    // Copy MemDC2 DIBSection instance to the Original Bitmap mbmp
                    mbmp = Image.FromHbitmap(DibSec);

                    // Clean Up
                    SelectObject(MemDC2, Ptr3);
                    // The objects that were in the DCs before are selected back before the brush,
                    // bitmaps and DCs are deleted, because GDI objects should not be deleted while
                    // they are still selected.
                    SelectObject(MemDC2, Ptr2);
                    SelectObject(MemDC1, Ptr1);
                    DeleteObject(brush);
                    DeleteObject(Hbmp);
                    DeleteObject(Ptr3);
                    DeleteObject(pixptr);
                    DeleteObject(Ptr2);
                    DeleteObject(Ptr1);
                    DeleteObject(DibSec);
                    DeleteDC(MemDC2);
                    DeleteDC(MemDC1);
                    Hbmp = IntPtr.Zero;
                    Ptr3 = IntPtr.Zero;
                    pixptr = IntPtr.Zero;
                    Ptr2 = IntPtr.Zero;
                    Ptr1 = IntPtr.Zero;
                    DibSec = IntPtr.Zero;
                    MemDC1 = IntPtr.Zero;
                    MemDC2 = IntPtr.Zero;
                    // Clearing the handles and the header leaves no usable handle values behind in
                    // these locals after cleanup.
                    Bmpinfo = new BITMAPINFOHEADER();

                    // Picture Changed
                    _changeFlag = true;
                    GlobalFile.SetChangeFlag(true);
                }
            }
            catch (Exception ex)
            {
                GlobalFile.WriteToErrorLog(ex.ToString());
                // Any failure in the GDI sequence is logged and reported with the localized
                // out-of-memory message. mbmp keeps whatever value it had at that point.
                Interaction.MsgBox(GlobalFile.Language.GetString("*OutOfMemoryException"), MsgBoxStyle.Exclamation);
            }
        }

        /// <summary>
        /// Switches the active tool to the pen. The order of steps matters: open polygon, selection
        /// and text modes are closed while _selectedTool still names the old tool, and only then is
        /// it overwritten.
        /// </summary>
        private void tlbPen_Click(System.Object sender, System.EventArgs e)
        {
            // Every tool button is unchecked except buttons whose name starts with tlbZoom, so the
            // zoom toggles keep their state.
            foreach (System.Windows.Forms.ToolStripItem btn in tlsPaintingTools.Items)
            {
                if (btn is System.Windows.Forms.ToolStripButton && !btn.Name.StartsWith("tlbZoom"))
                {
                    // Deselect other buttons
                    if (((System.Windows.Forms.ToolStripButton)btn).Checked)
                    {
                        ((System.Windows.Forms.ToolStripButton)btn).Checked = false;
                    }
                }
            }
            // An unfinished polygon is completed before the tool changes, so its points are not
            // left pending.
            if (_selectedTool == LanneTecPaint.PaintItem.Polygon)
            {
                finishPolygon();
            }
            if (_Selection != null)
            {
                EndSelectionMode(true);
            }

            // Tool settings are swapped only when the tool really changes. Clicking Pen again
            // keeps the current settings instead of reloading them.
            if (_selectedTool == LanneTecPaint.PaintItem.Text)
            {
                EndTextMode(true);
            }

            // Save Last Settings and Load Current Program
            if (_selectedTool != LanneTecPaint.PaintItem.Pen)
            {
                SavePaintingToolSettings(_selectedTool);
                LoadPaintingToolSettings(LanneTecPaint.PaintItem.Pen);
            }

            // Change Back To Normal Draw Mode
            if (_selectedTool == LanneTecPaint.PaintItem.Text)
            {
                // This checks the old tool before _selectedTool is reassigned below. Moving the
                // assignment above this check would leave text mode switched on.
                SetTextMode(false);
            }

            // Both the current tool and the last-used tool are set to Pen.
            tlbPen.Checked = true;

            // Save Paint Mode
            _selectedTool = LanneTecPaint.PaintItem.Pen;
            _lastSelectedTool = LanneTecPaint.PaintItem.Pen;

            // Set Cursor
            IntPtr PenHandle = ModApi.LoadCursorFromFile(System.IO.Path.Combine(GlobalFile.SysPath, @"Cursors\LanneTecPaint_Pen.cur"));
            // If the cursor file is missing or fails to load, the handle is zero and _cursor keeps
            // its previous cursor.
            if (PenHandle != IntPtr.Zero)
            {
                _cursor = new System.Windows.Forms.Cursor(PenHandle);
            }

            // Enabled Options
            if (!grpPenSize.Enabled)
            {
                // The pen only uses a line width, so the fill, gradient and font groups are
                // disabled.
                grpPenSize.Enabled = true;
            }
            if (grpBorderFilling.Enabled)
            {
                grpBorderFilling.Enabled = false;
            }
            if (grpColorGradient.Enabled)
            {
                grpColorGradient.Enabled = false;
            }
            if (grpFont.Enabled)
            {
                grpFont.Enabled = false;
            }
        }

        /// <summary>
        /// Switches the active tool to the line tool in the same order as tlbPen_Click: buttons are
        /// unchecked, open modes closed, settings swapped and the mode reset, and only then are the
        /// new tool and cursor recorded.
        /// </summary>
        private void tlbLine_Click(System.Object sender, System.EventArgs e)
        {
            foreach (System.Windows.Forms.ToolStripItem btn in tlsPaintingTools.Items)
            {
                if (btn is System.Windows.Forms.ToolStripButton && !btn.Name.StartsWith("tlbZoom"))
                {
                    // Deselect other buttons
                    if (((System.Windows.Forms.ToolStripButton)btn).Checked)
                    {
                        ((System.Windows.Forms.ToolStripButton)btn).Checked = false;
                    }
                }
            }
            // An open polygon is finished first, so its segments are committed before the line
            // tool takes over.
            if (_selectedTool == LanneTecPaint.PaintItem.Polygon)
            {
                finishPolygon();
            }
            if (_Selection != null)
            {
                EndSelectionMode(true);
            }

            if (_selectedTool == LanneTecPaint.PaintItem.Text)
            {
                EndTextMode(true);
            }

            // Save Last Settings and Load Current Program
            if (_selectedTool != LanneTecPaint.PaintItem.Line)
            {
                // The outgoing tool's settings are saved before the line settings are loaded, so
                // the switch cannot overwrite either one.
                SavePaintingToolSettings(_selectedTool);
                LoadPaintingToolSettings(LanneTecPaint.PaintItem.Line);
            }

            // Change Back To Normal Draw Mode
            if (_selectedTool == LanneTecPaint.PaintItem.Text)
            {
                SetTextMode(false);
            }

            tlbLine.Checked = true;

            // Save Paint Mode
            _selectedTool = LanneTecPaint.PaintItem.Line;
            // The line tool uses the cross cursor from GetCrossCursor rather than a cursor file.
            _lastSelectedTool = LanneTecPaint.PaintItem.Line;

            // Set Cursor
            _cursor = GetCrossCursor();

            // Enabled Options
            if (!grpPenSize.Enabled)
            {
                // Like the pen, the line tool uses only the pen size, so the fill, gradient and
                // font groups are disabled.
                grpPenSize.Enabled = true;
            }
            if (grpBorderFilling.Enabled)
            {
                grpBorderFilling.Enabled = false;
            }
            if (grpColorGradient.Enabled)
            {
                grpColorGradient.Enabled = false;
            }
            if (grpFont.Enabled)
            {
                grpFont.Enabled = false;
            }
        }
    }
}
