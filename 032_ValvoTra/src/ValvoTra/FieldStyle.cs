/*
 * Holds how a field looks in each of its states: per-state lists of two back colors, a fore color,
 * a symbol cell, a text number, a blink flag and a shape, plus one font per project language and
 * single layout settings. The constructors fill every state with gray backgrounds, black text, no
 * symbol, text 0, no blink and a rectangle shape, and give each language a 10-point sans serif
 * font. Indexed accessors read or write one state's entry and throw for an index outside the list.
 * Equality compares layout, positions, gradient and per-state values, and Serialize packs the
 * settings into one byte array.
 */
using System;
using System.Data.SqlTypes;
using System.Drawing;
using System.Windows.Forms;
using System.Collections.Generic;
using System.Text;
using Microsoft.VisualBasic;
using GlblFile = Microsoft.VisualBasic.FileSystem;
using Microsoft.VisualBasic.CompilerServices;
using System.Runtime.CompilerServices;
using ValvoTra.Darstellung;
namespace ValvoTra
{
	public class FieldStyle
	{
		/// <summary>
		/// Length of every per-state list; it is set only by the constructors, so the lists never
		/// change length through this class.
		/// </summary>
		private int _StateCount;
		private List<Color> _PrimaryBackColors;
		private List<Color> _SecondaryBackColors;
		private List<Color> _ForeColors;
		private List<Point> _symbols;
		private List<int> _texts;
		/// <summary>
		/// One font per project language rather than per state; its length follows LanguageCount at
		/// construction, independent of the state count.
		/// </summary>
		private List<Font> _fonts;
		private List<bool> _blink;
		private FieldImageLayout _imageLayout;
		private Darstellung.TextImageRelation _TextImageRelation;
		private FieldGradient _gradient;
		private Rectangle _symbolLocation;
		private Point _TextLocation;
		private TextImageAlignment _Alignment;
		private byte _Angle;
		private bool _Transparent;
		private List<FieldShape> _shapes;

		// Zustandszahl eines Stils: die Maus-über-Darstellung hat einen Zustand.
		public static class StyleMode
		{
			public const int MouseOver = 1;
		}

		/// <summary>
		/// Builds a 16-state style, so each per-state list gets entries 0 to 15.
		/// </summary>
		public FieldStyle()
		{
			_StateCount = 16;
			_PrimaryBackColors = new List<Color>();
			_SecondaryBackColors = new List<Color>();
			_ForeColors = new List<Color>();
			_symbols = new List<Point>();
			_texts = new List<int>();
			_fonts = new List<Font>();
			_blink = new List<bool>();
			_shapes = new List<FieldShape>();
			int loopTo = _StateCount - 1;
			for (int i = 0; i <= loopTo; i++)
			{
				_PrimaryBackColors.Add(Color.FromArgb(255, 192, 192, 192));
				_SecondaryBackColors.Add(Color.FromArgb(255, 192, 192, 192));
				_ForeColors.Add(Color.Black);
				// (-1,-1) means no symbol; Serialize adds 1 to each coordinate, so this default is
				// written as bytes 0,0.
				_symbols.Add(new Point(-1, -1));
				_texts.Add(0);
				_blink.Add(false);
				_shapes.Add(FieldShape.Rectangle);
			}
			// Reads the global project, so a project must be loaded before any style is built;
			// with LanguageCount 0 the font list stays empty.
			int loopTo1 = GlobalFile.glbProject.LanguageCount - 1;
			for (int i = 0; i <= loopTo1; i++)
				_fonts.Add(new Font(FontFamily.GenericSansSerif, 10f));
		}



		/// <summary>
		/// A StateCount of zero or less leaves every per-state list empty, and each indexed
		/// accessor then throws.
		/// </summary>
		public FieldStyle(int StateCount)
		{
			_StateCount = StateCount;
			_PrimaryBackColors = new List<Color>();
			_SecondaryBackColors = new List<Color>();
			_ForeColors = new List<Color>();
			_symbols = new List<Point>();
			_texts = new List<int>();
			_fonts = new List<Font>();
			_blink = new List<bool>();
			_shapes = new List<FieldShape>();
			int loopTo = StateCount - 1;
			for (int i = 0; i <= loopTo; i++)
			{
				_PrimaryBackColors.Add(Color.FromArgb(255, 192, 192, 192));
				_SecondaryBackColors.Add(Color.FromArgb(255, 192, 192, 192));
				_ForeColors.Add(Color.Black);
				_symbols.Add(new Point(-1, -1));
				_texts.Add(0);
				_blink.Add(false);
				_shapes.Add(FieldShape.Rectangle);
			}
			int loopTo1 = GlobalFile.glbProject.LanguageCount - 1;
			for (int i = 0; i <= loopTo1; i++)
				_fonts.Add(new Font(FontFamily.GenericSansSerif, 10f));
		}

		public int StateCount
		{
			get
			{
				return _StateCount;
			}
		}


		/// <summary>
		/// Other .NET languages see this indexer as a property named Shape; the index is a state
		/// number.
		/// </summary>
		[IndexerName("Shape")]
		public FieldShape this[int index]
		{
			get
			{
				return _shapes[index];
			}
			set
			{
				_shapes[index] = value;
			}
		}

		public TextImageAlignment Alignment
		{
			get
			{
				return _Alignment;
			}
			set
			{
				_Alignment = value;
			}
		}

		public byte Angle
		{
			get
			{
				return _Angle;
			}
			set
			{
				_Angle = value;
			}
		}

		public bool Transparent
		{
			get
			{
				return _Transparent;
			}
			set
			{
				_Transparent = value;
			}
		}

		public Color get_PrimaryBackColor(int index)
		{
			return _PrimaryBackColors[index];
		}

		public void set_PrimaryBackColor(int index, Color value)
		{
			_PrimaryBackColors[index] = value;
		}

		public Color get_SecondaryBackColor(int index)
		{
			return _SecondaryBackColors[index];
		}

		public void set_SecondaryBackColor(int index, Color value)
		{
			_SecondaryBackColors[index] = value;
		}

		public Color get_ForeColor(int index)
		{
			return _ForeColors[index];
		}

		public void set_ForeColor(int index, Color value)
		{
			_ForeColors[index] = value;
		}

		public Point get_Symbol(int index)
		{
			return _symbols[index];
		}

		public void set_Symbol(int index, Point value)
		{
			_symbols[index] = value;
		}

		public int get_Text(int index)
		{
			return _texts[index];
		}

		public void set_Text(int index, int value)
		{
			_texts[index] = value;
		}

		public Font get_Font(int index)
		{
			return _fonts[index];
		}

		/// <summary>
		/// Replaces the font only when Equals reports a difference; a null value throws on the
		/// Equals call.
		/// </summary>
		public void set_Font(int index, Font value)
		{
			if (!value.Equals(_fonts[index]))
				_fonts[index] = value;
		}

		public bool get_Blink(int index)
		{
			return _blink[index];
		}

		public void set_Blink(int index, bool value)
		{
			_blink[index] = value;
		}

		public Darstellung.TextImageRelation TextImageRelation
		{
			get
			{
				return _TextImageRelation;
			}
			set
			{
				_TextImageRelation = value;
			}
		}

		public Rectangle SymbolLocation
		{
			get
			{
				return _symbolLocation;
			}
			set
			{
				_symbolLocation = value;
			}
		}

		public Point TextLocation
		{
			get
			{
				return _TextLocation;
			}
			set
			{
				_TextLocation = value;
			}
		}

		public FieldImageLayout ImageLayout
		{
			get
			{
				return _imageLayout;
			}
			set
			{
				_imageLayout = value;
			}
		}

		public FieldGradient Gradient
		{
			get
			{
				return _gradient;
			}
			set
			{
				_gradient = value;
			}
		}


		/// <summary>
		/// Defined through ==, so the two operators always give opposite answers.
		/// </summary>
		public static bool operator != (FieldStyle style1, FieldStyle style2)
		{
			return style1 == style2 == false;
		}

		/// <summary>
		/// Two null references are equal and a single null is unequal; the casts to object keep the
		/// null checks from calling this operator again.
		/// </summary>
		public static bool operator == (FieldStyle style1, FieldStyle style2)
		{
			if ((object)style1 != null && (object)style2 != null)
			{
				if (style1.ImageLayout != style2.ImageLayout)
					return false;
				if (style1.TextImageRelation != style2.TextImageRelation)
					return false;
				if (style1.SymbolLocation != style2.SymbolLocation)
					return false;
				if (style1.TextLocation != style2.TextLocation)
					return false;
				if (style1.Gradient != style2.Gradient)
					return false;
				// Styles with different state counts are unequal; Blink, Shape, Angle, Alignment
				// and Transparent do not take part in the comparison.
				if (style1.StateCount == style2.StateCount)
				{
					int loopTo = style1.StateCount - 1;
					for (int i = 0; i <= loopTo; i++)
					{
						if (style1.get_PrimaryBackColor(i) != style2.get_PrimaryBackColor(i))
							return false;
						if (style1.get_SecondaryBackColor(i) != style2.get_SecondaryBackColor(i))
							return false;
						if (style1.get_ForeColor(i) != style2.get_ForeColor(i))
							return false;
						if (style1.get_Symbol(i) != style2.get_Symbol(i))
							return false;
						if (style1.get_Text(i) != style2.get_Text(i))
							return false;
						// Fonts are compared only at state indices that exist in both font lists,
						// so language fonts beyond StateCount, or missing from one style, do not
						// change the result.
						if (i < style1._fonts.Count && i < style2._fonts.Count && style1.get_Font(i).Equals(style2.get_Font(i)) == false)
							return false;
					}
					return true;
				}
				else
				{
					return false;
				}
			}
			else if ((object)style1 == null && (object)style2 == null)
			{
				return true;
			}
			return false;
		}

		public void Save(string path)
		{
			// Nothing to Do...
		}

		public void Load(string path)
		{
			// Nothing to Do...
		}

		/// <summary>
		/// Layout: 18 header bytes; then per-state blocks in the order blink, shape, text number,
		/// symbol, primary, secondary and fore color; then 5 bytes per language font; then the font
		/// name table.
		/// </summary>
		public byte[] Serialize() // Serialize
		{
			// Per state this counts 1+1+2+2+4+4+4 = 18 bytes, so 16 states and 2 languages give 18
			// + 288 + 10 = 316 bytes before the name additions.
			int buf_length = 18 + _StateCount + _StateCount + _StateCount * 2 + _StateCount * 2 + _StateCount * 4 + _StateCount * 4 + _StateCount * 4 + GlobalFile.glbProject.LanguageCount * 5;
			List<string> fonts = new List<string>();
			// For each font name not seen before, adds 5 bytes, and for a non-empty name also its
			// length capped at 255.
			int loopTo = GlobalFile.glbProject.LanguageCount - 1;
			for (int i = 0; i <= loopTo; i++)
			{
				if (_fonts[i] != null)
				{
					int j = fonts.IndexOf(_fonts[i].Name);
					if (j == -1)
					{
						buf_length += 5;
						if ((object)_fonts[i].Name != null && _fonts[i].Name.Length > 0)
						{
							fonts.Add(_fonts[i].Name);
							if (_fonts[i].Name.Length <= 255)
							{
								fonts.Add(_fonts[i].Name);
								buf_length += _fonts[i].Name.Length;
							}
							else
							{
								fonts.Add(_fonts[i].Name.Substring(0, 255));
								buf_length += 255;
							}
						}
					}
				}
			}

			byte[] buf = new byte[buf_length -1 + 1];


			try
			{
				buf[0] = (byte)((int)_imageLayout);
				buf[1] = (byte)((int)_TextImageRelation);
				buf[2] = (byte)((int)_gradient);
				buf[3] = _Angle;
				buf[4] = (byte)((int)_Alignment);
				// Negating 1 and truncating to a byte wraps it to 255; false stays 0.
				buf[5] = (byte)(-((byte)(_Transparent ? 1 : 0))); // True:255
				// Each coordinate takes two bytes, from I2B with selector 0 and then 1.
				buf[6] = GlobalFile.I2B(_TextLocation.X, 0);
				buf[7] = GlobalFile.I2B(_TextLocation.X, 1);
				buf[8] = GlobalFile.I2B(_TextLocation.Y, 0);
				buf[9] = GlobalFile.I2B(_TextLocation.Y, 1);
				buf[10] = GlobalFile.I2B(_symbolLocation.X, 0);
				buf[11] = GlobalFile.I2B(_symbolLocation.X, 1);
				buf[12] = GlobalFile.I2B(_symbolLocation.Y, 0);
				buf[13] = GlobalFile.I2B(_symbolLocation.Y, 1);
				buf[14] = GlobalFile.I2B(_symbolLocation.Width, 0);
				buf[15] = GlobalFile.I2B(_symbolLocation.Width, 1);
				buf[16] = GlobalFile.I2B(_symbolLocation.Height, 0);
				buf[17] = GlobalFile.I2B(_symbolLocation.Height, 1);
				// i is the running write position; each loop below advances it by the size of the
				// field it writes.
				int i = 18;
				int loopTo1 = _StateCount - 1;
				for (int i1 = 0; i1 <= loopTo1; i1++)
				{
					buf[i] = (byte)(-((byte)(_blink[i1] ? 1 : 0))); // True:255
					i += 1;
				}

				int loopTo2 = _StateCount - 1;
				for (int i1 = 0; i1 <= loopTo2; i1++)
				{
					buf[i] = (byte)(_shapes[i1]);
					i += 1;
				}

				int loopTo3 = _StateCount - 1;
				for (int i1 = 0; i1 <= loopTo3; i1++)
				{
					// Copies the first two of the four BitConverter bytes, which on little-endian
					// machines are the low 16 bits of the text number.
					System.Buffer.BlockCopy(BitConverter.GetBytes(_texts[i1]), 0, buf, i, 2);
					i += 2;
				}

				int loopTo4 = _StateCount - 1;
				for (int i1 = 0; i1 <= loopTo4; i1++)
				{
					// Storing X+1 and Y+1 turns the no-symbol value -1 into 0; a coordinate of 255
					// or more wraps when cast to byte.
					buf[i] = (byte)(_symbols[i1].X + 1);
					buf[i + 1] = (byte)(_symbols[i1].Y + 1);
					i += 2;
				}

				int loopTo5 = _StateCount - 1;
				for (int i1 = 0; i1 <= loopTo5; i1++)
				{
					Color argb = _PrimaryBackColors[i1];
					// ToArgb packs alpha, red, green and blue into one int, stored as its four
					// BitConverter bytes.
					System.Buffer.BlockCopy(BitConverter.GetBytes(argb.ToArgb()), 0, buf, i, 4);
					i += 4;
				}

				int loopTo6 = _StateCount - 1;
				for (int i1 = 0; i1 <= loopTo6; i1++)
				{
					Color argb = _SecondaryBackColors[i1];
					System.Buffer.BlockCopy(BitConverter.GetBytes(argb.ToArgb()), 0, buf, i, 4);
					i += 4;
				}

				int loopTo7 = _StateCount - 1;
				for (int i1 = 0; i1 <= loopTo7; i1++)
				{
					Color argb = _ForeColors[i1];
					System.Buffer.BlockCopy(BitConverter.GetBytes(argb.ToArgb()), 0, buf, i, 4);
					i += 4;
				}

				// The name list is rebuilt so each language record can hold the position of its
				// font name in the table written after it; languages that share a name share one
				// index.
				fonts = new List<string>();
				int index = -1;
				int loopTo8 = GlobalFile.glbProject.LanguageCount - 1;
				for (int i1 = 0; i1 <= loopTo8; i1++)
				{
					if (_fonts[i1] != null)
					{
						index = fonts.IndexOf(_fonts[i1].Name);
						if (index == -1)
						{
							fonts.Add(_fonts[i1].Name);
							checked
							{
								index = fonts.Count - 1;
							}
						}

						buf[i] = GlobalFile.I2B(index, 0);
						buf[i + 1] = GlobalFile.I2B(index, 1);
						// The size is rounded to whole points, with halves going to the even
						// value, so 10.5 becomes 10.
						buf[i + 2] = GlobalFile.I2B((int)(Math.Round(_fonts[i1].Size)), 0);
						buf[i + 3] = GlobalFile.I2B((int)(Math.Round(_fonts[i1].Size)), 1);
						// Each Font flag becomes 0 or 255, and the mask keeps one bit: Italic 1,
						// Bold 2, Underline 4, Strikeout 8, so bold italic gives 3.
						buf[i + 4] = (byte)((byte)(-(_fonts[i1].Italic ? 1 : 0)) & 1 | (byte)(-(_fonts[i1].Bold ? 1 : 0)) & 2 | (byte)(-(_fonts[i1].Underline ? 1 : 0)) & 4 | (byte)(-(_fonts[i1].Strikeout ? 1 : 0)) & 8);
						i += 5;


					}
				}

				byte[] chars = null;
				int loopTo9 = fonts.Count - 1;
				for (int i1 = 0; i1 <= loopTo9; i1++)
				{
					// Null and empty names write nothing; each other name is stored as a length
					// byte followed by ASCII bytes, with non-ASCII characters turned into '?'.
					if ((object)fonts[i1] != null && string.Compare(fonts[i1], string.Empty) != 0)
					{
						chars = Encoding.ASCII.GetBytes(fonts[i1]);
						if (chars.Length <= 255)
						{
							buf[i] = checked((byte)chars.Length);
							System.Buffer.BlockCopy(chars, 0, buf, i + 1, chars.Length);
							i += (checked((byte)chars.Length) + 1);
						}
						else
						{
							// Names longer than 255 ASCII bytes are cut to 255, and the length
							// byte reads 255.
							buf[i] = 255;
							System.Buffer.BlockCopy(chars, 0, buf, i + 1, 255);
							i += 256;
						}

						chars = null;
					}
				}

				chars = null;
				fonts = null;

			}
			catch (Exception ex)
			{
				// On any failure the error is logged and shown in a message box, and the buffer is
				// still returned as far as it was filled.
				ProjectData.SetProjectError(ex);
				Exception e = ex;
				GlobalFile.WriteToErrorLog(e.ToString());
				Interaction.MsgBox(e.ToString(), Constants.vbOKOnly);
				ProjectData.ClearProjectError();
			}

			return buf;
		}

		public FieldStyle Deserialize(byte[] dataArray, int offset, int length)
		{
			FieldStyle style = null;
			return style;
		}

	}
}
