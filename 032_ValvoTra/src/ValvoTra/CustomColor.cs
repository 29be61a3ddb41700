/*
 * Stores a colour as four separate bytes for alpha, red, green and blue, and converts to and from
 * System.Drawing.Color and packed ARGB integers. Equality compares all four bytes, both through
 * the operators and through Equals. The string forms list the bytes separated by semicolons.
 */
using System;
using System.Drawing;

namespace ValvoTra
{
    public class CustomColor
    {
        private byte _A;
        private byte _R;
        private byte _G;
        private byte _B;

        /// <summary>
        /// Defaults to opaque black.
        /// </summary>
        public CustomColor()
        {
            _A = 255;
            _R = 0;
            _G = 0;
            _B = 0;
        }

        public CustomColor(byte A, byte R, byte G, byte B)
        {
            _A = A;
            _R = R;
            _G = G;
            _B = B;
        }

        /// <summary>
        /// Alpha is set to 255, which is fully opaque.
        /// </summary>
        public CustomColor(byte R, byte G, byte B)
        {
            _A = 255;
            _R = R;
            _G = G;
            _B = B;
        }

        public CustomColor(Color c)
        {
            _A = c.A;
            _R = c.R;
            _G = c.G;
            _B = c.B;
        }

        public byte A
        {
            get { return _A; }
            set
            {
                if (value != _A)
                {
                    _A = value;
                }
            }
        }

        public byte R
        {
            get { return _R; }
            set
            {
                if (value != _R)
                {
                    _R = value;
                }
            }
        }

        public byte G
        {
            get { return _G; }
            set
            {
                if (value != _G)
                {
                    _G = value;
                }
            }
        }

        public byte B
        {
            get { return _B; }
            set
            {
                if (value != _B)
                {
                    _B = value;
                }
            }
        }

        public static bool operator !=(CustomColor c1, CustomColor c2)
        {
            return !(c1 == c2);
        }

        /// <summary>
        /// The object casts compare references without calling this operator again; two nulls are
        /// equal, while one null against a colour is not.
        /// </summary>
        public static bool operator ==(CustomColor c1, CustomColor c2)
        {
            if ((object)c1 != null && (object)c2 != null)
            {
                if (c1.A == c2.A && c1.R == c2.R && c1.G == c2.G && c1.B == c2.B)
                {
                    return true;
                }
                else
                {
                    return false;
                }
            }
            else if ((object)c1 == null && (object)c2 == null)
            {
                return true;
            }
            else
            {
                return false;
            }
        }

        public int ToArgb()
        {
            Color c = Color.FromArgb(_A, _R, _G, _B);
            return c.ToArgb();
        }


        /// <summary>
        /// With ignoreAlpha the result is opaque, whatever _A holds.
        /// </summary>
        public Color ToColor(bool ignoreAlpha = false)
        {
            if (ignoreAlpha)
            {
                return Color.FromArgb(255, _R, _G, _B);
            }
            else
            {
                return Color.FromArgb(_A, _R, _G, _B);
            }
        }


        /// <summary>
        /// Unpacks an ARGB integer through Color; for example, 0xFF102030 gives A 255, R 16, G 32,
        /// B 48.
        /// </summary>
        public static CustomColor FromArgb(int argb)
        {
            return new CustomColor(Color.FromArgb(argb));
        }

        public static CustomColor FromArgb(byte A, byte R, byte G, byte B)
        {
            return new CustomColor(A, R, G, B);
        }

        /// <summary>
        /// Alpha comes first, as in "255;16;32;48"; ToString_RGB leaves it out.
        /// </summary>
        public override string ToString()
        {
            return _A.ToString() + ";" + _R.ToString() + ";" + _G.ToString() + ";" + _B.ToString();
        }

        public string ToString_RGB()
        {
            return _R.ToString() + ";" + _G.ToString() + ";" + _B.ToString();
        }

        /// <summary>
        /// Halves each colour byte and keeps alpha. Math.Round rounds halves to the even neighbour,
        /// so 255 gives 127.5 and then 128, while 201 gives 100.5 and then 100.
        /// </summary>
        public CustomColor Darken()
        {
            return new CustomColor(_A, (byte)Math.Round((float)_R / 2), (byte)Math.Round((float)_G / 2), (byte)Math.Round((float)_B / 2));
        }

        /// <summary>
        /// Returns false for null or any other type; otherwise it returns true only if all four
        /// bytes match, as with ==.
        /// </summary>
        public override bool Equals(object obj)
        {
            bool functionReturnValue = false;
            try
            {
                if (object.ReferenceEquals(obj, null) || !(obj is CustomColor))
                {
                    return false;
                }
                CustomColor c = (CustomColor)obj;
                functionReturnValue = c.A.CompareTo(_A) == 0 && c.R.CompareTo(_R) == 0 && c.G.CompareTo(_G) == 0 && c.B.CompareTo(_B) == 0;
                c = null;
            }
            catch (Exception ex)
            {
                functionReturnValue = false;
            }

            return functionReturnValue;
        }
    }
}
