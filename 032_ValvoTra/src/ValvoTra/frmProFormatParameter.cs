/*
 * Collects one value for a print-format parameter in a small dialog. The constructor matches the
 * parameter string against suffixes and localized names to choose numeric or text input, sets the
 * allowed range or length, and shows a description. Key and text events then limit what can be
 * typed and turn the OK button on or off. For ASCII parameters, OK rewrites the text just before
 * the dialog closes. The caller reads GetValue afterwards. VarString, mode and maxChars are shared
 * by all steps and are only set in the constructor.
 */
using System;
using System.Windows.Forms;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;

namespace ValvoTra
{
	public partial class frmProFormatParameter
	{
		private string VarString;
		/// <summary>
		/// If no constructor branch matches, this keeps its default 0, so GetValue returns the
		/// hidden nudValue's value.
		/// </summary>
		private int mode; //0=Numeric / 1=Text
		/// <summary>
		/// Stays 0 unless setTextBounds runs, and only the text branches of the constructor call
		/// it.
		/// </summary>
		private int maxChars; //wie viele Zeichen dürfen bei der Texteingabe maximal eingegeben werden?

		/// <summary>
		/// InitializeComponent must run before any control is touched, because the control
		/// properties are null until then.
		/// </summary>
		public frmProFormatParameter(string s)
		{
			this.FormClosing += new FormClosingEventHandler(this.frmProFormatParameter_FormClosing);
			this.Load += new EventHandler(this.frmProFormatParameter_Load);
			this.InitializeComponent();
			// Must be set before setNumberBounds, setTextBounds and setDescription, which all
			// compare against it.
			VarString = s;
			//Initialisierung der Steuerelemente
			if (s.EndsWith("=xx"))
			{ //numerisch 2-Stellig
				nudValue.Visible = true;
				setNumberBounds();
				mode = 0;
				// A NumericUpDown always holds a value inside its range, so OK can be enabled at
				// once; text modes wait for txtValue_TextChanged.
				btnOK.Enabled = true;
			}
			else if (s.EndsWith("=xxxx"))
			{
				txtValue.Visible = true;
				setTextBounds();
				mode = 1;
			}
			else if (Operators.CompareString(s, GlobalFile.Language.GetString("*ProFormat_ASCII"), false) == 0)
			{
				txtValue.Visible = true;
				setTextBounds();
				mode = 1;
			}
			else if (Operators.CompareString(s, GlobalFile.Language.GetString("*ProFormat_String"), false) == 0)
			{
				txtValue.Visible = true;
				setTextBounds();
				mode = 1;
			}
			else if (s.EndsWith("=x"))
			{
				txtValue.Visible = true;
				setTextBounds();
				mode = 1;
			}
			setDescription();
		}
		/// <summary>
		/// Matches VarString against localized parameter names; if none match, the label keeps its
		/// designer text.
		/// </summary>
		private void setDescription()
		{
			var lab = lblDescription;
			string parameter = VarString;
			if (Operators.CompareString(parameter, GlobalFile.Language.GetString("*ProFormat_Zeilenanzahl"), false) == 0)
			{
				lab.Text = GlobalFile.Language.GetString("*ProFormat_Zeilenanzahl_desc");
			}
			else if (Operators.CompareString(parameter, GlobalFile.Language.GetString("*ProFormat_Drucker"), false) == 0)
			{
				lab.Text = GlobalFile.Language.GetString("*ProFormat_Drucker_desc");
			}
			else if (Operators.CompareString(parameter, GlobalFile.Language.GetString("*ProFormat_PHöhe"), false) == 0)
			{
				lab.Text = GlobalFile.Language.GetString("*ProFormat_PHöhe_desc");
			}
			else if (Operators.CompareString(parameter, GlobalFile.Language.GetString("*ProFormat_PBreite"), false) == 0)
			{
				lab.Text = GlobalFile.Language.GetString("*ProFormat_PBreite_desc");
			}
			else if (Operators.CompareString(parameter, GlobalFile.Language.GetString("*ProFormat_PSize"), false) == 0)
			{
				lab.Text = GlobalFile.Language.GetString("*ProFormat_PSize_desc");
			}
			else if (Operators.CompareString(parameter, GlobalFile.Language.GetString("*ProFormat_Font"), false) == 0)
			{
				lab.Text = GlobalFile.Language.GetString("*ProFormat_Font_desc");
			}
			else if (Operators.CompareString(parameter, GlobalFile.Language.GetString("*ProFormat_FSize"), false) == 0)
			{
				lab.Text = GlobalFile.Language.GetString("*ProFormat_FSize_desc");
			}
			else if (Operators.CompareString(parameter, GlobalFile.Language.GetString("*ProFormat_Linie"), false) == 0)
			{
				lab.Text = GlobalFile.Language.GetString("*ProFormat_Linie_desc");
			}
			else if (Operators.CompareString(parameter, GlobalFile.Language.GetString("*ProFormat_Leer"), false) == 0)
			{
				lab.Text = GlobalFile.Language.GetString("*ProFormat_Leer_desc");
			}
			else if (Operators.CompareString(parameter, GlobalFile.Language.GetString("*ProFormat_ASCII"), false) == 0)
			{
				lab.Text = GlobalFile.Language.GetString("*ProFormat_ASCII_desc");
			}
			else if (Operators.CompareString(parameter, GlobalFile.Language.GetString("*ProFormat_String"), false) == 0)
			{
				lab.Text = GlobalFile.Language.GetString("*ProFormat_String_desc");
			}
			else if (Operators.CompareString(parameter, GlobalFile.Language.GetString("*ProFormat_FN"), false) == 0)
			{
				lab.Text = GlobalFile.Language.GetString("*ProFormat_FN_desc");
			}
			else if (Operators.CompareString(parameter, GlobalFile.Language.GetString("*ProFormat_TOP"), false) == 0)
			{
				lab.Text = GlobalFile.Language.GetString("*ProFormat_TOP_desc");
			}
			else if (Operators.CompareString(parameter, GlobalFile.Language.GetString("*ProFormat_LEFT"), false) == 0)
			{
				lab.Text = GlobalFile.Language.GetString("*ProFormat_LEFT_desc");
			}
			else if (Operators.CompareString(parameter, GlobalFile.Language.GetString("*ProFormat_RIGHT"), false) == 0)
			{
				lab.Text = GlobalFile.Language.GetString("*ProFormat_RIGHT_desc");
			}
			else if (Operators.CompareString(parameter, GlobalFile.Language.GetString("*ProFormat_BOTTOM"), false) == 0)
			{
				lab.Text = GlobalFile.Language.GetString("*ProFormat_BOTTOM_desc");
			}
			lab = null;
		}
		/// <summary>
		/// If no name matches, nudValue keeps the NumericUpDown default range of 0 to 100.
		/// </summary>
		private void setNumberBounds()
		{
			string parameter = VarString;
			if (Operators.CompareString(parameter, GlobalFile.Language.GetString("*ProFormat_Zeilenanzahl"), false) == 0)
			{ //1..99
				nudValue.Minimum = 1;
				nudValue.Maximum = 99;
			}
			else if (Operators.CompareString(parameter, GlobalFile.Language.GetString("*ProFormat_PHöhe"), false) == 0 | Operators.CompareString(parameter, GlobalFile.Language.GetString("*ProFormat_PBreite"), false) == 0 | Operators.CompareString(parameter, GlobalFile.Language.GetString("*ProFormat_PSize"), false) == 0 | Operators.CompareString(parameter, GlobalFile.Language.GetString("*ProFormat_FSize"), false) == 0 | Operators.CompareString(parameter, GlobalFile.Language.GetString("*ProFormat_Linie"), false) == 0 | Operators.CompareString(parameter, GlobalFile.Language.GetString("*ProFormat_Leer"), false) == 0 | Operators.CompareString(parameter, GlobalFile.Language.GetString("*ProFormat_TOP"), false) == 0 | Operators.CompareString(parameter, GlobalFile.Language.GetString("*ProFormat_LEFT"), false) == 0 | Operators.CompareString(parameter, GlobalFile.Language.GetString("*ProFormat_RIGHT"), false) == 0 | Operators.CompareString(parameter, GlobalFile.Language.GetString("*ProFormat_BOTTOM"), false) == 0)
			{ //1..999
				// The non-short-circuit | evaluates every comparison, but the result is the same
				// as with ||.
				nudValue.Minimum = 1;
				nudValue.Maximum = 999;
			}
			else if (Operators.CompareString(parameter, GlobalFile.Language.GetString("*ProFormat_Font"), false) == 0)
			{ //0..255
				nudValue.Minimum = 0;
				nudValue.Maximum = 255;
			}
		}
		private void setTextBounds()
		{
			string parameter = VarString;
			if (Operators.CompareString(parameter, GlobalFile.Language.GetString("*ProFormat_String"), false) == 0)
			{ //max. 30 Zeichen
				maxChars = 30;
			}
			else if (Operators.CompareString(parameter, GlobalFile.Language.GetString("*ProFormat_Drucker"), false) == 0)
			{ //max. 20 Zeichen
				maxChars = 20;
			}
			else if (Operators.CompareString(parameter, GlobalFile.Language.GetString("*ProFormat_FN"), false) == 0)
			{ //max. 25 Zeichen
				maxChars = 25;
			}
			else if (Operators.CompareString(parameter, GlobalFile.Language.GetString("*ProFormat_ASCII"), false) == 0)
			{ //max. 3 Zeichen
				maxChars = 3;
			}
			else
			{
				// Parameters with no fixed length, such as the "=xxxx" and "=x" suffix cases, get
				// no practical limit.
				maxChars = int.MaxValue;
			}
		}
		public string GetValue
		{
			get
			{
				if (this.mode == 0)
				{
					// With integer bounds, this gives plain digits such as "12".
					return nudValue.Value.ToString();
				}
				else if (this.mode == 1)
				{
					return txtValue.Text;
				}
				else
				{
					return string.Empty;
				}
			}
		}

		private void frmProFormatParameter_FormClosing(object sender, FormClosingEventArgs e)
		{
			// Stores position and size under an empty key; LoadFormState reads the same key on
			// Load.
			GlobalFile.SaveFormState(this, "");
		}

		private void frmProFormatParameter_Load(object sender, EventArgs e)
		{
			GlobalFile.LoadFormState(this, "");
			// The designer texts such as "*btnOK" serve as language keys and are replaced by their
			// translations here.
			btnOK.Text = GlobalFile.Language.GetString(btnOK.Text);
			btnCancel.Text = GlobalFile.Language.GetString(btnCancel.Text);
			Text = VarString;
		}

		private void txtValue_KeyPress(object sender, KeyPressEventArgs e)
		{
			//ASCII -> Nur Ziffern erlauben
			if (Operators.CompareString(VarString, GlobalFile.Language.GetString("*ProFormat_ASCII"), false) == 0)
			{
				// 48 to 57 are the character codes for the digits 0 to 9, and 8 is backspace; any
				// other key is swallowed.
				short i = (short)Strings.Asc(e.KeyChar);
				if (i < 48 | i > 57)
				{ //keine Ziffer
					if (i != 8)
					{ //Backspace
						e.Handled = true;
					}
				}
			}
			//Begrenzung der Eingabe
			if (txtValue.Text.Length >= maxChars && Strings.Asc(e.KeyChar) != 8)
			{ //Backspace
				// Applies in every text mode; backspace stays allowed at the limit. Example for
				// ASCII with maxChars 3: after "255", any further digit is blocked.
				e.Handled = true;
			}
		}

		private void txtValue_TextChanged(object sender, EventArgs e)
		{
			//OK-Button aktivieren, wenn Mind. 1 Zeichen
			if (txtValue.Text.Length > 0)
			{
				// Any non-empty text enables OK; the ASCII check below can disable it again.
				btnOK.Enabled = true;
			}
			else
			{
				btnOK.Enabled = false;
			}
			//Prüfung aus ASCII
			if (Operators.CompareString(VarString, GlobalFile.Language.GetString("*ProFormat_ASCII"), false) == 0)
			{
				// Val reads the leading number. Example: "300" gives 300, which is above 255, so
				// OK is disabled; "65" keeps it enabled.
				if (txtValue.Text.Length > 0 & Conversion.Val(txtValue.Text) >= 0d & Conversion.Val(txtValue.Text) <= 255d)
				{ //0-255 erlaubt
					btnOK.Enabled = true;
				}
				else
				{ //andere Zahl
					btnOK.Enabled = false;
				}
			}
		}

		private void btnOK_Click(object sender, EventArgs e)
		{
			//Nur bei ASCII: Wert einlesen und in Alarmtext konvertieren
			if (Operators.CompareString(VarString, GlobalFile.Language.GetString("*ProFormat_ASCII"), false) == 0)
			{
				// Runs before the form closes through DialogResult.OK. Example: "65" gives Val 65,
				// which formats as "065", so the text becomes "^065" and GetValue returns that.
				txtValue.Text = "^" + Strings.Format(Conversion.Val(txtValue.Text), "000");
			}
		}
	}
}
