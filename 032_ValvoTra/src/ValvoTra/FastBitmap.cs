/*
 * Gives byte-level pixel access to a GDI+ bitmap. The constructor locks a 32bpp bitmap, or a 32bpp
 * copy of any other format, and copies every scan line into a managed byte array. GetPixel,
 * SetPixel and DrawGrid read and write only that array. UpdateImage copies the array back into the
 * locked memory, and Unlock releases the lock, so edits show only if UpdateImage runs before
 * Unlock. Image, Width and Height describe the locked bitmap, which is the copy when the input was
 * not 32bpp.
 */
using System;
using System.Drawing;
using System.Drawing.Imaging;
using System.Runtime.InteropServices;
using Microsoft.VisualBasic;

namespace ValvoTra
{
    public class FastBitmap
    {

        private Bitmap _bmp;
        private BitmapData _bmpData;
        private IntPtr _ptr;
        /// <summary>
        /// Bytes per pixel of the locked bitmap; every offset into _rgbValues is computed from it.
        /// </summary>
        private int _BytesPerPixel;
        /// <summary>
        /// Managed copy of the locked pixel memory, Stride bytes per row and Height rows, padding
        /// included.
        /// </summary>
        private byte[] _rgbValues;

        public FastBitmap(ref Bitmap bmp)
        {
            bool b_IsIndexed = false;

            // This first switch only decides whether a copy is needed. A format not listed leaves
            // the value at 0, which also leads to the copy.
            switch (bmp.PixelFormat)
            {     
                case PixelFormat.Format1bppIndexed:
                case PixelFormat.Format8bppIndexed:
                case PixelFormat.Format4bppIndexed:
                    _BytesPerPixel = 1; // 8:1 ... 1
                    break;

                case PixelFormat.Format16bppArgb1555:
                case PixelFormat.Format16bppGrayScale:
                case PixelFormat.Format16bppRgb555:
                case PixelFormat.Format16bppRgb565:
                        _BytesPerPixel = 2;  // 2:1
                        break;

                case PixelFormat.Format24bppRgb:
                        _BytesPerPixel = 3;
                        break;

                case PixelFormat.Format32bppArgb:
                case PixelFormat.Format32bppPArgb:
                case PixelFormat.Format32bppRgb:
                        _BytesPerPixel = 4; // 1:4
                        break;

                case PixelFormat.Format48bppRgb:
                        _BytesPerPixel = 6; // 1:6
                        break;

                case PixelFormat.Format64bppArgb:
                case PixelFormat.Format64bppPArgb:
                        _BytesPerPixel = 8; // 1:8
                        break;

            }

            // Only the 4-byte formats lock the caller's bitmap directly. Every other format,
            // indexed and 3-byte 24bpp included, is first redrawn onto a new 32bpp copy, so edits
            // to those do not reach the caller's bitmap.
            if (_BytesPerPixel != 4)
                b_IsIndexed = true;

            if (b_IsIndexed)
            {
                // The Graphics object is not disposed here.
                _bmp = new Bitmap(bmp.Width, bmp.Height, PixelFormat.Format32bppRgb);
                Graphics g = Graphics.FromImage(_bmp);
                g.DrawImage(bmp, new Rectangle(0, 0, bmp.Width, bmp.Height));
            }
            else
                _bmp = bmp;

            // Locks with the bitmap's own format. The lock stays held until Unlock, and _ptr is
            // valid only while it is held.
            _bmpData = _bmp.LockBits(new Rectangle(0, 0, _bmp.Width, _bmp.Height), ImageLockMode.ReadWrite, _bmp.PixelFormat);
            _ptr = _bmpData.Scan0;

            // Reads the format of _bmp, not of the input. After a copy that format is
            // Format32bppRgb, so every instance ends up with 4 bytes per pixel.
            switch (_bmp.PixelFormat)
            {
                case PixelFormat.Format1bppIndexed:
                case PixelFormat.Format8bppIndexed:
                case PixelFormat.Format4bppIndexed:
                    _BytesPerPixel = 1; // 8:1 ... 1
                    break;

                case PixelFormat.Format16bppArgb1555:
                case PixelFormat.Format16bppGrayScale:
                case PixelFormat.Format16bppRgb555:
                case PixelFormat.Format16bppRgb565:
                    _BytesPerPixel = 2;  // 2:1
                    break;

                case PixelFormat.Format24bppRgb:
                    _BytesPerPixel = 3;
                    break;

                case PixelFormat.Format32bppArgb:
                case PixelFormat.Format32bppPArgb:
                case PixelFormat.Format32bppRgb:
                    _BytesPerPixel = 4; // 1:4
                    break;

                case PixelFormat.Format48bppRgb:
                    _BytesPerPixel = 6; // 1:6
                    break;

                case PixelFormat.Format64bppArgb:
                case PixelFormat.Format64bppPArgb:
                    _BytesPerPixel = 8; // 1:8
                    break;
            }

            // The -1 and +1 cancel, giving Stride × Height bytes; for example, a stride of 400 and
            // a height of 300 give 120000.
            _rgbValues = new byte[(_bmpData.Stride * _bmp.Height - 1) + 1];
            int index = 0;
            Int64 i64Bitmap = _ptr.ToInt64();
            // Copies one row per pass, a full stride each time, so row y starts at y × Stride in
            // both the buffer and the locked memory.
            for (int i = 0; i <= _bmp.Height - 1; i++)
            {
                System.Runtime.InteropServices.Marshal.Copy(new IntPtr(i64Bitmap), _rgbValues, index, _bmpData.Stride);
               
                // checked makes an overflowing offset throw instead of wrapping.
                index = checked(index + _bmpData.Stride);
                i64Bitmap = checked(i64Bitmap + _bmpData.Stride);
            
            }

        }

        /// <summary>
        /// Reverse of the constructor's copy. It writes the whole buffer back row by row, so it
        /// must run while the bits are still locked, before Unlock.
        /// </summary>
        public void UpdateImage()
        {
            int index = 0;
            Int64 i64Bitmap = _ptr.ToInt64();
            for (int i = 0; i <= _bmp.Height - 1; i++)
            {
              System.Runtime.InteropServices.Marshal.Copy(_rgbValues, index, new IntPtr(i64Bitmap), _bmpData.Stride);
            
              index = checked(index + _bmpData.Stride);
              i64Bitmap = checked(i64Bitmap + _bmpData.Stride);
            
            }
        }

        /// <summary>
        /// The offset is x times the bytes per pixel plus y times the stride. For example, with 4
        /// bytes per pixel and a stride of 400, point (2,3) lands at 8 + 1200 = 1208. An offset
        /// past the buffer returns Black. Bytes in B, G, R, A memory order are passed to FromArgb
        /// as alpha, red, green and blue.
        /// </summary>
        public Color GetPixel(int x, int y)
        {
            // Byte stide ... y
            int nOffest = checked(_BytesPerPixel * x + (y * _bmpData.Stride));

            // Only the upper end is tested. An offset within the last pixel's width of the end
            // returns Black.
            if (nOffest <= checked(_rgbValues.Length - _BytesPerPixel))
            { 
                if (_BytesPerPixel == 4)
                    return checked(Color.FromArgb(_rgbValues[nOffest + 3], _rgbValues[nOffest + 2], _rgbValues[nOffest + 1], _rgbValues[nOffest]));
                else
                    return checked(Color.FromArgb(_rgbValues[nOffest], _rgbValues[nOffest + 1], _rgbValues[nOffest + 2]));
            }
            else
                return System.Drawing.Color.Black;

        }

        /// <summary>
        /// Writes only into the managed buffer, so the bitmap changes after UpdateImage. An offset
        /// outside the tested range is skipped without any error.
        /// </summary>
        public void SetPixel(int x, int y, Color c)
        {
            // Byte stide ... y
            int nOffest = checked(_BytesPerPixel * x + (y * _bmpData.Stride));
            // In 4-byte mode B goes to the lowest byte and A to the highest. The 3-byte branch
            // uses a strict less-than check, so the last pixel of the buffer is never written.
            if (_BytesPerPixel == 4)
            {
                if (nOffest <= checked(_rgbValues.Length - _BytesPerPixel))
                {
                    _rgbValues[nOffest] = c.B;
                    _rgbValues[checked(nOffest + 1)] = c.G;
                    _rgbValues[checked(nOffest + 2)] = c.R;
                    _rgbValues[checked(nOffest + 3)] = c.A;
                }
            }
            else
            {
                if (nOffest < checked(_rgbValues.Length  - _BytesPerPixel))
                {
                    _rgbValues[nOffest] = c.R;
                    _rgbValues[checked(nOffest + 1)] = c.G;
                    _rgbValues[checked(nOffest + 2)] = c.B;
                }
            }
        }

        /// <summary>
        /// Visits only points where x and y are multiples of GridSize, so it marks grid
        /// intersections, not lines. GridSize must be positive, because with zero the loops never
        /// advance.
        /// </summary>
        public void DrawGrid(int GridSize)
        {
            try
            {
                
                // The width passes through text only to become a long; the bound is Width - 1.
                for (long x = 0; x <= checked(long.Parse(_bmp.Width.ToString()) - 1); x += GridSize)
                {

                    for (long y = 0; y <= checked(long.Parse(_bmp.Height.ToString()) - 1); y += GridSize)
                    {
                        // Uses the same offset rule as GetPixel, with long arithmetic, then casts
                        // each index to int.
                        long nOffest = checked(_BytesPerPixel * x + (y * this._bmpData.Stride));

                        // Pixel Value
                        if (checked(_rgbValues[(int)nOffest] * 299 + _rgbValues[(int)(nOffest + 1L)] * 587 + _rgbValues[(int)(nOffest + 2L)] * 114) < 96000)
                        {
                            // White
                            _rgbValues[checked((int)nOffest)] = 255;
                            _rgbValues[checked((int)(nOffest + 1L))] = 255;
                            _rgbValues[checked((int)(nOffest + 2L))] = 255;
                        }
                        else
                        {
                            // Black
                            _rgbValues[checked((int)nOffest)] = 0;
                            _rgbValues[checked((int)(nOffest + 1L))] = 0;
                            _rgbValues[checked((int)(nOffest + 2L))] = 0;
                        }

                    }
                }

            }
            catch (Exception ex)
            {
                // Any exception stops the drawing partway and is shown in a message box. Points
                // already changed stay changed in the buffer.
                Interaction.MsgBox(ex.ToString(), MsgBoxStyle.OkOnly, null);
            }
        }

        /// <summary>
        /// Returns the locked bitmap itself, which is the 32bpp copy when the input was in another
        /// format.
        /// </summary>
        public Image Image
        {
            get
            {
                return _bmp;
            }
        }

        public int Width
        {
            get
            {
                return _bmp.Width;
            }
        }
        public int Height
        {
            get
            {
                return _bmp.Height;
            }
        }

        /// <summary>
        /// After this call _ptr no longer points at valid pixel memory, so UpdateImage must not
        /// follow it.
        /// </summary>
        public void Unlock()
        {
            _bmp.UnlockBits(_bmpData);
        }


    }
}
