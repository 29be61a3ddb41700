/*
 * Fills an image region, or replaces a colour, with a solid colour, a linear gradient, a hatch
 * pattern or a tiled image file for the paint form. The three flood-fill methods share one scheme.
 * A stack-based four-way fill from the seed point collects the connected pixels whose RGB equals
 * the seed's, and then each collected pixel is copied from a separately painted buffer bitmap. The
 * three ExchangeColorBy methods instead scan the whole image and replace every pixel equal to the
 * seed colour, wherever it lies, with the pixel at the same position in a painted bitmap, while
 * ExchangeColor writes one plain colour in place. All of them read and write pixels through
 * FastBitmap wrappers, report caught exceptions through GlobalFile and a message box, and on most
 * paths end by raising both the form's change flag and the global one.
 */
#pragma warning disable CA1416
using System;
using System.Collections;
using System.Collections.Generic;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.IO;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;
using Microsoft.VisualBasic;
using WeifenLuo.WinFormsUI.Docking;

namespace ValvoTra
{
    public partial class frmLanneTecPaint : DockContent
    {
        private bool _changeFlag = false;    // To indicate that user has changed something, since that last time the data is saved
        /// <summary>
        /// Paths of image files used as tiled textures. The image-texture methods look them up by
        /// index and skip the operation when the index is out of range or the file does not exist.
        /// </summary>
        private List<string> _ImageTextures = new List<string>();

        /// <summary>
        /// Declares the gdi32 GetPixel export, which returns the colour at a device-context point
        /// as an integer.
        /// </summary>
        [DllImport("gdi32", EntryPoint = "GetPixel", SetLastError = true, CharSet = CharSet.Ansi, ExactSpelling = true)]
        private static extern int GetPixel(IntPtr hdc, int X, int Y);

        /// <summary>
        /// Flood-fills the four-connected region of pixels that match the seed's RGB with a linear
        /// gradient from col1 to col2. The gradient is stretched over the region's bounding box,
        /// not the whole image. When the seed lies inside the image, img is replaced through ref
        /// with a new bitmap; otherwise img is left unchanged, but the change flags are still set.
        /// </summary>
        private void GradientFloodFill(ref Image img, Point fillPt, Color col1, Color col2, LinearGradientMode lgm)
        {
            try
            {

                // Every operand is a plain comparison, so the non-short-circuit & only rejects a
                // seed outside the image, for example X equal to Width.
                if (fillPt.X >= 0 & fillPt.X < img.Width & fillPt.Y >= 0 & fillPt.Y < img.Height)
                {
                    // Works on a copy, so the caller's image is not touched until the final
                    // assignment to img.
                    var bmpImage = new Bitmap(img);
                    // Only R, G and B are kept, so pixels that differ from the seed only in alpha
                    // still match and are filled.
                    var seedRed = bmpImage.GetPixel(fillPt.X, fillPt.Y).R;
                    var seedGreen = bmpImage.GetPixel(fillPt.X, fillPt.Y).G;
                    var seedBlue = bmpImage.GetPixel(fillPt.X, fillPt.Y).B;
                    byte blueTarget, greenTarget, redTarget;
                    // Pick a marker colour based on whether the seed is pure blue (0, 0, 255). Each
                    // neighbour is repainted with the marker when it is pushed, so the marker must
                    // fail the match test below. Otherwise a pixel could be pushed again and the
                    // loop would not end.
                    if (seedRed == 0 & seedGreen == 0 & seedBlue == 255)
                    {
                        blueTarget = 0;
                        greenTarget = 0;
                        redTarget = 255;
                    }
                    else
                    {
                        blueTarget = 255;
                        greenTarget = 0;
                        redTarget = 0;
                    }
                    // An explicit stack stands in for recursion, so a large region cannot overflow
                    // the call stack; 1000 is only the initial capacity.
                    var pixel = new Stack(1000);
                    pixel.Push(new Point(fillPt.X, fillPt.Y));
                    // The seed is painted before the FastBitmap wraps the bitmap, but it gets its
                    // final colour later anyway, because every collected point, the seed included,
                    // is copied from the buffer.
                    bmpImage.SetPixel(fillPt.X, fillPt.Y, col1);
                    // stores the bitmap image in a locked memory bank for faster accessing & changing of pixels (Essential)
                    var fastPixel = new FastBitmap(ref bmpImage);
                    // Bounding box of the filled region, widened as points are popped. The seed is
                    // always popped, so after the loop the minimum never exceeds the maximum.
                    int minX = int.MaxValue, maxX = int.MinValue, minY = int.MaxValue, maxY = int.MinValue;
                    var flattenedPixels = new List<Point>();

                    while (pixel.Count > 0)
                    {
                        var pt = (Point)pixel.Pop();
                        // Every popped point is recorded for the copy pass after the loop. The
                        // marker colour alone could not tell filled pixels apart from pixels that
                        // already had that colour.
                        flattenedPixels.Add(pt);
                        if (pt.X < minX)
                            minX = pt.X;
                        if (pt.Y < minY)
                            minY = pt.Y;
                        if (pt.X > maxX)
                            maxX = pt.X;
                        if (pt.Y > maxY)
                            maxY = pt.Y;

                        // Each neighbour is bounds-checked, matched on RGB against the seed, then
                        // pushed and painted with the marker at once, so no other neighbour can
                        // push it a second time.
                        if (pt.X > 0)
                        {
                            var ptc = fastPixel.GetPixel(pt.X - 1, pt.Y);
                            if (ptc.R == seedRed && ptc.G == seedGreen && ptc.B == seedBlue)
                            {
                                pixel.Push(new Point(pt.X - 1, pt.Y));
                                fastPixel.SetPixel(pt.X - 1, pt.Y, Color.FromArgb(redTarget, greenTarget, blueTarget));
                            }
                        }

                        if (pt.Y > 0)
                        {
                            var ptc = fastPixel.GetPixel(pt.X, pt.Y - 1);
                            if (ptc.R == seedRed && ptc.G == seedGreen && ptc.B == seedBlue)
                            {
                                pixel.Push(new Point(pt.X, pt.Y - 1));
                                fastPixel.SetPixel(pt.X, pt.Y - 1, Color.FromArgb(redTarget, greenTarget, blueTarget));
                            }
                        }

                        if (pt.X < bmpImage.Width - 1)
                        {
                            var ptc = fastPixel.GetPixel(pt.X + 1, pt.Y);
                            if (ptc.R == seedRed && ptc.G == seedGreen && ptc.B == seedBlue)
                            {
                                pixel.Push(new Point(pt.X + 1, pt.Y));
                                fastPixel.SetPixel(pt.X + 1, pt.Y, Color.FromArgb(redTarget, greenTarget, blueTarget));
                            }
                        }

                        if (pt.Y < bmpImage.Height - 1)
                        {
                            var ptc = fastPixel.GetPixel(pt.X, pt.Y + 1);
                            if (ptc.R == seedRed && ptc.G == seedGreen && ptc.B == seedBlue)
                            {
                                pixel.Push(new Point(pt.X, pt.Y + 1));
                                fastPixel.SetPixel(pt.X, pt.Y + 1, Color.FromArgb(redTarget, greenTarget, blueTarget));
                            }
                        }
                    }
                    // Example: a region spanning x from 10 to 14 on the single row y = 3 gives
                    // width 4 and height 0, so the buffer below is 6 by 2 pixels.
                    int width = maxX - minX;
                    int height = maxY - minY;
                    if (width < 0)
                        width = 0;
                    if (height < 0)
                        height = 0;
                    // The +2 keeps the buffer at least 2 by 2 even for a one-pixel region, so
                    // Bitmap is never asked for a zero size.
                    var bufferImage = new Bitmap(width + 2, height + 2);
                    var g = Graphics.FromImage(bufferImage);
                    // Drawing at minus the box's origin lines the buffer up with the region, so
                    // buffer pixel (0, 0) corresponds to image pixel (minX, minY).
                    checked { g.DrawImage(img, -minX, -minY); }   // Draw the flood filled region on the secondary image
                    var r2 = new Rectangle(0, 0, bufferImage.Width, bufferImage.Height);
                    // The brush rectangle is the buffer, so the col1-to-col2 ramp runs across the
                    // region's box and not across the whole image.
                    var lg2 = new LinearGradientBrush(r2, col1, col2, lgm);  // Create a new brush using the colors the user selected
                    g.FillRectangle(lg2, 0, 0, bufferImage.Width, bufferImage.Height); // create a new Rectangle the size of the Picture
                    lg2.Dispose();
                    lg2 = null;
                    g.Dispose();
                    g = null;
                    r2 = new Rectangle();
                    var fastBuffer = new FastBitmap(ref bufferImage);
                    foreach (var pt in flattenedPixels)
                    {
                        // Maps image coordinates into the buffer: with minX 10, a point at x 12
                        // reads buffer column 2. Offsets run from 0 to width while the buffer is
                        // width + 2 wide, so every lookup lands inside it.
                        fastPixel.SetPixel(pt.X, pt.Y, fastBuffer.GetPixel(pt.X - minX, pt.Y - minY));
                    }

                    fastBuffer.Unlock();
                    fastBuffer = null;
                    bufferImage.Dispose();
                    bufferImage = null;
                    // The image copy is unlocked and written back before it replaces the caller's
                    // image.
                    fastPixel.Unlock();
                    fastPixel.UpdateImage();
                    img = bmpImage;
                }
            }
            catch (Exception ex)
            {
                // Any failure in the fill is logged and shown, and the method still goes on to set
                // the change flags.
                GlobalFile.WriteToErrorLog(ex.ToString());
                Interaction.MsgBox(ex.ToString());
            }

            // The form's flag and the global one are both set, whether or not a fill took place.
            _changeFlag = true;
            GlobalFile.SetChangeFlag(true);
        }

        /// <summary>
        /// Uses the same four-way fill as GradientFloodFill, but paints the region with a hatch
        /// pattern that has col1 as foreground on a col2 background. The pattern is laid over a
        /// full-size buffer, so it lines up with image coordinates rather than with the region.
        /// </summary>
        private void TexturedFloodFill(ref Image img, Point fillPt, Color col1, Color col2, HatchStyle hatch)
        {
            try
            {

                if (fillPt.X >= 0 & fillPt.X < img.Width & fillPt.Y >= 0 & fillPt.Y < img.Height)
                {
                    var bmpImage = new Bitmap(img);
                    var seedRed = bmpImage.GetPixel(fillPt.X, fillPt.Y).R;
                    var seedGreen = bmpImage.GetPixel(fillPt.X, fillPt.Y).G;
                    var seedBlue = bmpImage.GetPixel(fillPt.X, fillPt.Y).B;
                    byte blueTarget, greenTarget, redTarget;
                    // Same choice of marker colour as in GradientFloodFill, for the same reason.
                    if (seedRed == 0 & seedGreen == 0 & seedBlue == 255)
                    {
                        blueTarget = 0;
                        greenTarget = 0;
                        redTarget = 255;
                    }
                    else
                    {
                        blueTarget = 255;
                        greenTarget = 0;
                        redTarget = 0;
                    }
                    var pixel = new Stack(1000);
                    pixel.Push(new Point(fillPt.X, fillPt.Y));
                    bmpImage.SetPixel(fillPt.X, fillPt.Y, col1);
                    // stores the bitmap image in a locked memory bank for faster accessing & changing of pixels (Essential)
                    var fastPixel = new FastBitmap(ref bmpImage);
                    int minX = int.MaxValue, maxX = int.MinValue, minY = int.MaxValue, maxY = int.MinValue;
                    var flattenedPixels = new List<Point>();

                    while (pixel.Count > 0)
                    {
                        var pt = (Point)pixel.Pop();
                        flattenedPixels.Add(pt);
                        if (pt.X < minX)
                            minX = pt.X;
                        if (pt.Y < minY)
                            minY = pt.Y;
                        if (pt.X > maxX)
                            maxX = pt.X;
                        if (pt.Y > maxY)
                            maxY = pt.Y;

                        if (pt.X > 0)
                        {
                            var ptc = fastPixel.GetPixel(pt.X - 1, pt.Y);
                            if (ptc.R == seedRed && ptc.G == seedGreen && ptc.B == seedBlue)
                            {
                                pixel.Push(new Point(pt.X - 1, pt.Y));
                                fastPixel.SetPixel(pt.X - 1, pt.Y, Color.FromArgb(redTarget, greenTarget, blueTarget));
                            }
                        }

                        if (pt.Y > 0)
                        {
                            var ptc = fastPixel.GetPixel(pt.X, pt.Y - 1);
                            if (ptc.R == seedRed && ptc.G == seedGreen && ptc.B == seedBlue)
                            {
                                pixel.Push(new Point(pt.X, pt.Y - 1));
                                fastPixel.SetPixel(pt.X, pt.Y - 1, Color.FromArgb(redTarget, greenTarget, blueTarget));
                            }
                        }

                        if (pt.X < bmpImage.Width - 1)
                        {
                            var ptc = fastPixel.GetPixel(pt.X + 1, pt.Y);
                            if (ptc.R == seedRed && ptc.G == seedGreen && ptc.B == seedBlue)
                            {
                                pixel.Push(new Point(pt.X + 1, pt.Y));
                                fastPixel.SetPixel(pt.X + 1, pt.Y, Color.FromArgb(redTarget, greenTarget, blueTarget));
                            }
                        }

                        if (pt.Y < bmpImage.Height - 1)
                        {
                            var ptc = fastPixel.GetPixel(pt.X, pt.Y + 1);
                            if (ptc.R == seedRed && ptc.G == seedGreen && ptc.B == seedBlue)
                            {
                                pixel.Push(new Point(pt.X, pt.Y + 1));
                                fastPixel.SetPixel(pt.X, pt.Y + 1, Color.FromArgb(redTarget, greenTarget, blueTarget));
                            }
                        }
                    }
                    // Full-size copy of img, so buffer coordinates equal image coordinates and no
                    // bounding-box offset is needed. The copied content is then entirely covered
                    // by the hatch fill.
                    var bufferImage = new Bitmap(img); // creates a bufferimage to add the final texture/gradient
                    var g = Graphics.FromImage(bufferImage);
                    var r2 = new Rectangle(0, 0, bufferImage.Width, bufferImage.Height);
                    var hb2 = new HatchBrush(hatch, col1, col2);  // Create a new brush using the colors the user selected
                    g.FillRectangle(hb2, 0, 0, bufferImage.Width, bufferImage.Height); // create a new Rectangle the size of the Picture
                    hb2.Dispose();
                    hb2 = null;
                    g.Dispose();
                    g = null;
                    r2 = new Rectangle();
                    var fastBuffer = new FastBitmap(ref bufferImage);
                    foreach (var pt in flattenedPixels)
                    {
                        // Each collected point takes the hatch pixel at the same position; for
                        // example, image (12, 3) reads buffer (12, 3).
                        fastPixel.SetPixel(pt.X, pt.Y, fastBuffer.GetPixel(pt.X, pt.Y));
                    }
                    fastBuffer.Unlock();
                    fastBuffer = null;
                    bufferImage.Dispose();
                    bufferImage = null;
                    fastPixel.Unlock();
                    fastPixel.UpdateImage();
                    img = bmpImage;
                }
            }
            catch (Exception ex)
            {
                GlobalFile.WriteToErrorLog(ex.ToString());
                Interaction.MsgBox(ex.ToString());
            }

            // Also reached when the seed lies outside the image or an exception was caught.
            _changeFlag = true;
            GlobalFile.SetChangeFlag(true);
        }

        /// <summary>
        /// Uses the same four-way fill, painted with the image file at
        /// _ImageTextures[textureIndex], tiled from the image's top-left corner. An out-of-range
        /// index or a missing file returns at once without setting the change flags, while a null
        /// img or a seed outside the image falls through and still sets them.
        /// </summary>
        private void ImageTexturedFloodFill(ref Image img, Point fillPt, Color col1, Color col2, int textureIndex)
        {
            try
            {

                if (img is object)
                {
                    if (textureIndex >= 0 && textureIndex <= _ImageTextures.Count - 1)
                    {
                        // If the file later fails to load, Image.FromFile throws and the catch
                        // below logs and shows the error.
                        if (File.Exists(_ImageTextures[textureIndex]) == true)
                        {
                            if (fillPt.X >= 0 & fillPt.X < img.Width & fillPt.Y >= 0 & fillPt.Y < img.Height)
                            {
                                var bmpImage = new Bitmap(img);
                                var seedRed = bmpImage.GetPixel(fillPt.X, fillPt.Y).R;
                                var seedGreen = bmpImage.GetPixel(fillPt.X, fillPt.Y).G;
                                var seedBlue = bmpImage.GetPixel(fillPt.X, fillPt.Y).B;
                                byte blueTarget, greenTarget, redTarget;
                                if (seedRed == 0 & seedGreen == 0 & seedBlue == 255)
                                {
                                    blueTarget = 0;
                                    greenTarget = 0;
                                    redTarget = 255;
                                }
                                else
                                {
                                    blueTarget = 255;
                                    greenTarget = 0;
                                    redTarget = 0;
                                }
                                var pixel = new Stack(1000);
                                pixel.Push(new Point(fillPt.X, fillPt.Y));
                                bmpImage.SetPixel(fillPt.X, fillPt.Y, col1);
                                // stores the bitmap image in a locked memory bank for faster accessing & changing of pixels (Essential)
                                var fastPixel = new FastBitmap(ref bmpImage);
                                int minX = int.MaxValue, maxX = int.MinValue, minY = int.MaxValue, maxY = int.MinValue;
                                var flattenedPixels = new List<Point>();

                                while (pixel.Count > 0)
                                {
                                    var pt = (Point)pixel.Pop();
                                    flattenedPixels.Add(pt);
                                    if (pt.X < minX)
                                        minX = pt.X;
                                    if (pt.Y < minY)
                                        minY = pt.Y;
                                    if (pt.X > maxX)
                                        maxX = pt.X;
                                    if (pt.Y > maxY)
                                        maxY = pt.Y;

                                    if (pt.X > 0)
                                    {
                                        var ptc = fastPixel.GetPixel(pt.X - 1, pt.Y);
                                        if (ptc.R == seedRed && ptc.G == seedGreen && ptc.B == seedBlue)
                                        {
                                            pixel.Push(new Point(pt.X - 1, pt.Y));
                                            fastPixel.SetPixel(pt.X - 1, pt.Y, Color.FromArgb(redTarget, greenTarget, blueTarget));
                                        }
                                    }

                                    if (pt.Y > 0)
                                    {
                                        var ptc = fastPixel.GetPixel(pt.X, pt.Y - 1);
                                        if (ptc.R == seedRed && ptc.G == seedGreen && ptc.B == seedBlue)
                                        {
                                            pixel.Push(new Point(pt.X, pt.Y - 1));
                                            fastPixel.SetPixel(pt.X, pt.Y - 1, Color.FromArgb(redTarget, greenTarget, blueTarget));
                                        }
                                    }

                                    if (pt.X < bmpImage.Width - 1)
                                    {
                                        var ptc = fastPixel.GetPixel(pt.X + 1, pt.Y);
                                        if (ptc.R == seedRed && ptc.G == seedGreen && ptc.B == seedBlue)
                                        {
                                            pixel.Push(new Point(pt.X + 1, pt.Y));
                                            fastPixel.SetPixel(pt.X + 1, pt.Y, Color.FromArgb(redTarget, greenTarget, blueTarget));
                                        }
                                    }

                                    if (pt.Y < bmpImage.Height - 1)
                                    {
                                        var ptc = fastPixel.GetPixel(pt.X, pt.Y + 1);
                                        if (ptc.R == seedRed && ptc.G == seedGreen && ptc.B == seedBlue)
                                        {
                                            pixel.Push(new Point(pt.X, pt.Y + 1));
                                            fastPixel.SetPixel(pt.X, pt.Y + 1, Color.FromArgb(redTarget, greenTarget, blueTarget));
                                        }
                                    }
                                }
                                // Blank buffer the size of the image; the texture brush covers all
                                // of it, repeating the file's picture as often as needed.
                                var bufferImage = new Bitmap(img.Width, img.Height);  // creates a bufferimage to add the final texture/gradient
                                var g = Graphics.FromImage(bufferImage);
                                // The second argument tells GDI+ to use any colour-management
                                // information embedded in the file.
                                var texturImage = Image.FromFile(_ImageTextures[textureIndex], true);
                                var tb = new TextureBrush(texturImage);
                                g.FillRectangle(tb, 0, 0, bufferImage.Width, bufferImage.Height);   // create a new Rectangle the size of the Picture
                                tb.Dispose();
                                tb = null;
                                g.Dispose();
                                g = null;
                                // The texture image is disposed only after the brush and the
                                // graphics are finished with it.
                                texturImage.Dispose();
                                texturImage = null;
                                var fastBuffer = new FastBitmap(ref bufferImage);
                                foreach (var pt in flattenedPixels)
                                {
                                    // As in TexturedFloodFill, buffer and image share coordinates,
                                    // so a pixel at (x, y) takes the texture pixel at (x, y).
                                    fastPixel.SetPixel(pt.X, pt.Y, fastBuffer.GetPixel(pt.X, pt.Y));
                                }
                                fastBuffer.Unlock();
                                fastBuffer = null;
                                bufferImage.Dispose();
                                bufferImage = null;
                                fastPixel.Unlock();
                                fastPixel.UpdateImage();
                                img = bmpImage;
                            }
                        }
                        else
                        {
                            // Returning here skips the change flags, unlike the paths that fall
                            // through the if blocks.
                            return;
                        }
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
                Interaction.MsgBox(ex.ToString());
            }

            _changeFlag = true;
            GlobalFile.SetChangeFlag(true);
        }

        /// <summary>
        /// Replaces every pixel in the whole image whose colour equals the one at pt with newColor,
        /// whether or not the pixel is connected to pt. The cast sits outside the try, so an Image
        /// that is not a Bitmap throws to the caller. A null img does nothing and leaves the change
        /// flags as they are.
        /// </summary>
        private void ExchangeColor(Image img, Point pt, Color newColor)
        {
            if (img is object)
            {
                var bmp = (Bitmap)img;
                var fp = new FastBitmap(ref bmp);
                // img is not passed by ref, so this assignment stays local to the method.
                img = bmp;
                {
                    var withBlock = fp;
                    try
                    {
                        // The colour at pt is read once, before the scan, and every pixel is
                        // compared against it. An exception from here on is logged and shown, and
                        // the finally still runs.
                        var oldColor = withBlock.GetPixel(pt.X, pt.Y);
                        int b;
                        int loopTo = withBlock.Width - 1;
                        // Scans column by column; a 100 by 50 image means 5000 comparisons, and
                        // each matching pixel is set to the new colour.
                        for (int x = 0; x <= loopTo; x++)
                        {
                            int loopTo1 = withBlock.Height - 1;
                            for (b = 0; b <= loopTo1; b++)
                            {
                                if (withBlock.GetPixel(x, b) == oldColor)
                                {
                                    // The three-argument FromArgb gives alpha 255, so newColor's
                                    // alpha is not carried over.
                                    var c = Color.FromArgb(newColor.R, newColor.G, newColor.B);
                                    withBlock.SetPixel(x, b, c);
                                }
                            }
                        }
                    }
                    catch (Exception ex)
                    {
                        GlobalFile.WriteToErrorLog(ex.ToString());
                        Interaction.MsgBox(ex.ToString());
                    }
                    finally
                    {
                        // Runs after an exception as well, so the bitmap is unlocked and its
                        // changes are written back in either case.
                        withBlock.Unlock();
                        withBlock.UpdateImage();
                        withBlock = null;
                    }
                }
                // Set after the finally, so an image whose replacement failed part-way is still
                // marked as changed.
                _changeFlag = true;
                GlobalFile.SetChangeFlag(true);

            }
        }

        /// <summary>
        /// Replaces every pixel anywhere in the image that equals the colour at pt with the pixel
        /// at the same position in a full-image fill chosen by cg. The fill is solid col1 for None,
        /// and otherwise a linear gradient from col1 to col2 in the given direction. The gradient
        /// spans the whole image, so with Horizontal a replaced pixel near the left edge comes out
        /// close to col1, wherever the matching pixels lie. img is replaced through ref with a new
        /// bitmap.
        /// </summary>
        private void ExchangeColorByGradient(ref Image img, Point pt, Color col1, Color col2, LanneTecPaint.ColorGradient cg)
        {

            try
            {
                if (img is object)
                {
                    var gradientBmp = new Bitmap(img);
                    var r = new Rectangle(0, 0, img.Width, img.Height);
                    Brush gradientBrush = null;
                    // A cg value not handled here leaves the brush null. gradientBmp then stays a
                    // plain copy of img, so the loop below writes each matching pixel back with
                    // the colour it already has.
                    switch (cg)
                    {
                        case LanneTecPaint.ColorGradient.None:
                            {
                                gradientBrush = new SolidBrush(col1);
                                break;
                            }

                        case LanneTecPaint.ColorGradient.Horizontal:
                            {
                                gradientBrush = new LinearGradientBrush(r, col1, col2, LinearGradientMode.Horizontal);
                                break;
                            }

                        case LanneTecPaint.ColorGradient.Vertical:
                            {
                                gradientBrush = new LinearGradientBrush(r, col1, col2, LinearGradientMode.Vertical);
                                break;
                            }

                        case LanneTecPaint.ColorGradient.DiagonalForward:
                            {
                                gradientBrush = new LinearGradientBrush(r, col1, col2, LinearGradientMode.ForwardDiagonal);
                                break;
                            }

                        case LanneTecPaint.ColorGradient.DiagonalBackward:
                            {
                                gradientBrush = new LinearGradientBrush(r, col1, col2, LinearGradientMode.BackwardDiagonal);
                                break;
                            }
                    }
                    r = new Rectangle();
                    Graphics g;
                    if (gradientBrush is object)
                    {
                        g = Graphics.FromImage(gradientBmp);
                        g.FillRectangle(gradientBrush, 0, 0, img.Width, img.Height);
                        g.Dispose();
                        gradientBrush.Dispose();
                        g = null;
                        gradientBrush = null;
                    }

                    // Second copy of the original image: the loop reads old colours from it and
                    // writes results into it, while gradientBmp only supplies replacement pixels.
                    var bufferBmp = new Bitmap(img);
                    var bmp = new FastBitmap(ref gradientBmp);
                    var bmp2 = new FastBitmap(ref bufferBmp);
                    // The target colour is read from the unmodified copy before any replacement.
                    // Full Color values are compared, alpha included.
                    var oldColor = bmp2.GetPixel(pt.X, pt.Y);
                    int b;
                    int loopTo = img.Width - 1;
                    for (int x = 0; x <= loopTo; x++)
                    {
                        int loopTo1 = img.Height - 1;
                        for (b = 0; b <= loopTo1; b++)
                        {
                            // Unlike the flood fills, matching covers the whole image and is not
                            // limited to pixels connected to pt.
                            if (bmp2.GetPixel(x, b) == oldColor)
                            {
                                bmp2.SetPixel(x, b, bmp.GetPixel(x, b));
                            }
                        }
                    }

                    oldColor = new Color();
                    bmp.Unlock();
                    bmp = null;
                    bmp2.UpdateImage();
                    bmp2.Unlock();
                    gradientBmp.Dispose();
                    gradientBmp = null;

                    // The result is copied into a fresh Bitmap before it is handed back through
                    // img.
                    img = new Bitmap(bufferBmp);
                }
            }
            catch (Exception ex)
            {
                GlobalFile.WriteToErrorLog(ex.ToString());
                Interaction.MsgBox(ex.ToString());
            }

            // Also reached when img is null or an exception was caught.
            _changeFlag = true;
            GlobalFile.SetChangeFlag(true);
        }

        /// <summary>
        /// Performs the same whole-image replacement as ExchangeColorByGradient, taking new pixels
        /// from a hatch pattern of col1 on col2 painted over the whole image. Because the pattern
        /// is in image coordinates, the replaced pixels show the hatch as if it were seen through
        /// them.
        /// </summary>
        private void ExchangeColorByTexture(ref Image img, Point pt, Color col1, Color col2, HatchStyle hatch)
        {
            try
            {
                if (img is object)
                {
                    var textureBmp = new Bitmap(img);
                    var hb = new HatchBrush(hatch, col1, col2);
                    Graphics g;
                    if (hb is object)
                    {
                        g = Graphics.FromImage(textureBmp);
                        g.FillRectangle(hb, 0, 0, img.Width, img.Height);
                        g.Dispose();
                        hb.Dispose();
                        g = null;
                        hb = null;
                    }

                    var bufferBmp = new Bitmap(img);
                    var bmp = new FastBitmap(ref textureBmp);
                    var bmp2 = new FastBitmap(ref bufferBmp);
                    // Read from the untouched copy, before any pixel is replaced.
                    var oldColor = bmp2.GetPixel(pt.X, pt.Y);
                    int b;
                    int loopTo = img.Width - 1;
                    for (int x = 0; x <= loopTo; x++)
                    {
                        int loopTo1 = img.Height - 1;
                        for (b = 0; b <= loopTo1; b++)
                        {
                            if (bmp2.GetPixel(x, b) == oldColor)
                            {
                                // Example: a matching pixel at (7, 2) takes the hatch pixel at (7,
                                // 2), which is col1 or col2 depending on where it falls in the
                                // pattern.
                                bmp2.SetPixel(x, b, bmp.GetPixel(x, b));
                            }
                        }
                    }

                    oldColor = new Color();
                    bmp.Unlock();
                    bmp = null;
                    bmp2.UpdateImage();
                    bmp2.Unlock();
                    textureBmp.Dispose();
                    textureBmp = null;

                    img = new Bitmap(bufferBmp);
                }
            }
            catch (Exception ex)
            {
                GlobalFile.WriteToErrorLog(ex.ToString());
                Interaction.MsgBox(ex.ToString());
            }

            _changeFlag = true;
            GlobalFile.SetChangeFlag(true);
        }

        /// <summary>
        /// Performs the same whole-image replacement, taking new pixels from the image file at
        /// _ImageTextures[textureindex], tiled from the top-left corner. An invalid index or a
        /// missing file returns early without setting the change flags.
        /// </summary>
        private void ExchangeColorByImageTexture(ref Image img, Point pt, Color col1, Color col2, int textureindex)
        {
            try
            {
                if (img is object)
                {
                    if (textureindex >= 0 && textureindex <= _ImageTextures.Count - 1)
                    {
                        if (File.Exists(_ImageTextures[textureindex]) == true)
                        {
                            // Starts blank at the image's size; FillRectangle then tiles the
                            // texture over all of it, so every coordinate of img has a texture
                            // pixel to copy.
                            var textureBmp = new Bitmap(img.Width, img.Height);
                            var texturImage = Image.FromFile(_ImageTextures[textureindex], true);
                            var tb = new TextureBrush(texturImage);
                            Graphics g;
                            if (tb is object)
                            {
                                g = Graphics.FromImage(textureBmp);
                                g.FillRectangle(tb, 0, 0, img.Width, img.Height);
                                g.Dispose();
                                tb.Dispose();
                                g = null;
                                tb = null;
                            }
                            // Disposed after the brush, which needs the image while it paints.
                            texturImage.Dispose();
                            texturImage = null;

                            var bufferBmp = new Bitmap(img);
                            var bmp = new FastBitmap(ref textureBmp);
                            var bmp2 = new FastBitmap(ref bufferBmp);
                            var oldColor = bmp2.GetPixel(pt.X, pt.Y);
                            int b;
                            int loopTo = img.Width - 1;
                            for (int x = 0; x <= loopTo; x++)
                            {
                                int loopTo1 = img.Height - 1;
                                for (b = 0; b <= loopTo1; b++)
                                {
                                    if (bmp2.GetPixel(x, b) == oldColor)
                                    {
                                        bmp2.SetPixel(x, b, bmp.GetPixel(x, b));
                                    }
                                }
                            }

                            oldColor = new Color();
                            bmp.Unlock();
                            bmp = null;
                            bmp2.UpdateImage();
                            bmp2.Unlock();
                            textureBmp.Dispose();
                            textureBmp = null;

                            img = new Bitmap(bufferBmp);
                        }
                        else
                        {
                            // Like the early exit for a bad index, this return skips the change
                            // flags.
                            return;
                        }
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
                Interaction.MsgBox(ex.ToString());
            }

            _changeFlag = true;
            GlobalFile.SetChangeFlag(true);
        }
    }
}
#pragma warning restore CA1416
