/*
 * Runs a dialog where the user enters a preset value and chooses its data type, number base and
 * byte order with radio buttons. The type radios' CheckedChanged handlers, which the designer's
 * property setters attach, enable or disable the base and byte-order groups. The Click handlers
 * attached in Load, VarTypeChanged and BaseChanged, rewrite the entered text for the new type or
 * base. Those two handlers depend on _lastVarType and m_lastBase, which hold the selection from
 * before the click, and they update those fields afterwards. KeyPress filters keystrokes by type
 * and base, setMaxInputLength sets the length limit, and btnOK_Click validates with checkValue
 * before storing the text for the caller to read through getVorgabe and the other getters.
 */
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using System;
using System.Linq;
using System.Text;
using System.Windows.Forms;
using System.Data;

namespace ValvoTra
{
    public partial class frmVDF_Vorgabe
    {

        /// <summary>
        /// No type radio is checked here, so getVorgabeTyp returns the enum's zero value until the
        /// user picks a type, while _lastVarType starts as Int.
        /// </summary>
        public frmVDF_Vorgabe()
        {
            // These handlers are attached before InitializeComponent, and the designer's property
            // setters attach the control events during that call.
            FormClosing += frmVDF_Vorgabe_FormClosing;
            this.KeyUp += frmVDF_Vorgabe_KeyUp;
            Load += frmVDF_Vorgabe_Load;
            InitializeComponent();
            _lastVarType = VorgabeTyp.VorgabeTyp_Int;
        }

        /// <summary>
        /// Opens the dialog preset to a data type and start text. A maxChars of -1, the default,
        /// leaves MaxLength untouched here and makes the String limit 512 in setMaxInputLength.
        /// </summary>
        public frmVDF_Vorgabe(VorgabeTyp varTyp, string currentValue, int maxChars = -1)
        {
            FormClosing += frmVDF_Vorgabe_FormClosing;
            this.KeyUp += frmVDF_Vorgabe_KeyUp;
            Load += frmVDF_Vorgabe_Load;
            InitializeComponent();

            // Checking a radio in code raises its CheckedChanged handler, which sets up the base
            // and byte-order groups. The Click handlers are attached only in Load, so
            // VarTypeChanged converts nothing here. A varTyp outside these cases leaves every type
            // radio unchecked.
            switch (varTyp)
            {
                case VorgabeTyp.VorgabeTyp_Bool: { this.rdbBool.Checked = true; break; }
                case VorgabeTyp.VorgabeTyp_Byte: { this.rdbByte.Checked = true; break; }
                case VorgabeTyp.VorgabeTyp_Int: { this.rdbInt.Checked = true; break; }
                case VorgabeTyp.VorgabeTyp_DInt: { this.rdbDInt.Checked = true; break; }
                case VorgabeTyp.VorgabeTyp_Real: { this.rdbReal.Checked = true; break; }
                case VorgabeTyp.VorgabeTyp_String: { this.rdbString.Checked = true; break; }
                case VorgabeTyp.VorgabeTyp_Word: { this.rdbWord.Checked = true; break; }
            }
            // Remembered as the previous type, so VarTypeChanged's first conversion starts from
            // it.
            _lastVarType = varTyp;
            m_currentValue = currentValue;
            m_maxChars = maxChars;
            // Only a non-negative limit is applied here. setMaxInputLength overwrites MaxLength
            // whenever a type or base radio is clicked.
            if (maxChars > -1)
            {
                txtVorgabe.MaxLength = maxChars;
            }
        }
        /// <summary>
        /// Holds the text that btnOK_Click accepted; read it after the dialog returns OK.
        /// </summary>
        public string getVorgabe
        {
            get { return m_Vorgabe; }
        }

        public VorgabeTyp getVorgabeTyp
        {
            get {
                // The first checked type radio decides the result; if none is checked, the enum's
                // zero value is returned.
                if (rdbBool.Checked) { return VorgabeTyp.VorgabeTyp_Bool; }
                else if (rdbByte.Checked) { return VorgabeTyp.VorgabeTyp_Byte; }
                else if (rdbInt.Checked) { return VorgabeTyp.VorgabeTyp_Int; }
                else if (rdbDInt.Checked) { return VorgabeTyp.VorgabeTyp_DInt; }
                else if (rdbReal.Checked) { return VorgabeTyp.VorgabeTyp_Real; }
                else if (rdbString.Checked) { return VorgabeTyp.VorgabeTyp_String; }
                else if (rdbWord.Checked) { return VorgabeTyp.VorgabeTyp_Word; }
                else return new VorgabeTyp();
               }
        }

        public ByteOrder getByteOrder
        {
            get {
                // rdbLow_High starts checked in the designer, so the zero-value fallback is
                // reached only if both radios are unchecked.
                if (rdbHigh_Low.Checked) { return ByteOrder.ByteOrder_HighLow; }
                else if (rdbLow_High.Checked) { return ByteOrder.ByteOrder_LowHigh; }
                else return new ByteOrder();
               }
        }

        public ZahlenSystem getZahlenSystem
        {
            get {
                // rdbDez starts checked in the designer; the zero value is returned only if no
                // base radio is checked.
                if (rdbBin.Checked) { return ZahlenSystem.ZahlenSystem_Bin; }
                else if (rdbDez.Checked) { return ZahlenSystem.ZahlenSystem_Dez; }
                else if (rdbHex.Checked) { return ZahlenSystem.ZahlenSystem_Hex; }
                else return new ZahlenSystem();
               }
        }

        private void txtVorgabe_TextChanged(object sender, EventArgs e)
        {
            m_Vorgabe = txtVorgabe.Text;
        }

        /// <summary>
        /// Validates the text against the currently checked type and base radios; btnOK_Click uses
        /// it. Bool and String accept any text. Numeric types accept the text only if, after
        /// conversion from the checked base, it fits the type's .NET range. A combination with no
        /// matching branch returns false.
        /// </summary>
        private bool checkValue(string value)
        {
            if (rdbBool.Checked == true)
            {
                return true;
            }

            else if (rdbByte.Checked == true)
            {
                // Byte text is parsed as decimal, 0 to 255, whatever base is checked.
                byte b = new byte();
                return byte.TryParse(value, out b);
            }

            else if (rdbInt.Checked == true || rdbWord.Checked == true)
            {
                // Int and Word share the signed 16-bit range -32768 to 32767; for example "40000"
                // fails here.
                if (rdbDez.Checked)
                {
                    short sh = new short();
                    return short.TryParse(value, out sh);
                }
                else if (rdbBin.Checked)
                {
                    // The binary text becomes an int and is printed back, so the range test runs
                    // on its decimal form.
                    int i = GlobalFile.Binary2Decimal(value);
                    short sh = new short();
                    return short.TryParse(i.ToString(), out sh);
                }
                else if (rdbHex.Checked)
                {
                    // VB's Val reads the text as hexadecimal through the &H prefix. For example
                    // "1F" gives 31, whose string "31" then passes the short test.
                    double i = Conversion.Val("&H" + value);
                    short sh = new short();
                    return short.TryParse(i.ToString(), out sh);
                }
            }

            else if (rdbDInt.Checked == true)
            {
                // DInt uses the signed 32-bit range, -2147483648 to 2147483647.
                if (rdbDez.Checked)
                {
                    int i = 0;
                    return int.TryParse(value, out i);
                }
                else if (rdbBin.Checked)
                {
                    int i = GlobalFile.Binary2Decimal(value);
                    int ii = 0;
                    return int.TryParse(i.ToString(), out ii);
                }
                else if (rdbHex.Checked)
                {
                    double i = Conversion.Val("&H" + value);
                    int ii = 0;
                    return int.TryParse(i.ToString(), out ii);
                }
            }

            else if (rdbReal.Checked == true)
            {
                // NumberStyles.Any with invariant format takes '.' as the decimal point and allows
                // exponents, whatever the user's culture; for example "1.5E3" parses to 1500.
                float f = 0f;
                
                return float.TryParse(value, System.Globalization.NumberStyles.Any, System.Globalization.NumberFormatInfo.InvariantInfo, out f);
            }

            else if (rdbString.Checked == true)
            {
                return true;
            }

            else if (rdbWord.Checked == true)
            {
                short sh = new short();
                return short.TryParse(value, out sh);
            }

            // Reached when no type radio is checked, or when Int, Word or DInt is checked with no
            // base radio checked.
            return false;
        }

        /// <summary>
        /// Makes the same checks as the overload above, but takes the base from the parameter
        /// instead of the base radios. This lets BaseChanged validate text written in the base that
        /// was active before the click. The Real branch here parses with the current culture.
        /// </summary>
        private bool checkValue(string value, ZahlenSystem @base)
        {
            if (rdbBool.Checked == true)
            {
                return true;
            }

            else if (rdbByte.Checked == true)
            {
                byte b = new byte();
                return byte.TryParse(value, out b);
            }

            else if (rdbInt.Checked == true || rdbWord.Checked == true)
            {
                if (@base == ZahlenSystem.ZahlenSystem_Dez)
                {
                    short sh = new short();
                    return short.TryParse(value, out sh);
                }
                else if (@base == ZahlenSystem.ZahlenSystem_Bin)
                {
                    int i = GlobalFile.Binary2Decimal(value);
                    short sh = new short();
                    return short.TryParse(i.ToString(), out sh);
                }
                else if (@base == ZahlenSystem.ZahlenSystem_Hex)
                {
                    double i = Conversion.Val("&H" + value);
                    short sh = new short();
                    return short.TryParse(i.ToString(), out sh);
                }
            }

            else if (rdbDInt.Checked == true)
            {
                if (@base == ZahlenSystem.ZahlenSystem_Dez)
                {
                    int i = new int();
                    return int.TryParse(value, out i);
                }
                else if (@base == ZahlenSystem.ZahlenSystem_Bin)
                {
                    int i = GlobalFile.Binary2Decimal(value);
                    int ii = new int();
                    return int.TryParse(i.ToString(), out ii);
                }
                else if (@base == ZahlenSystem.ZahlenSystem_Hex)
                {
                    double i = Conversion.Val("&H" + value);
                    int ii = new int();
                    return int.TryParse(i.ToString(), out ii);
                }
            }

            else if (rdbReal.Checked == true)
            {
                float f = new float();
                return float.TryParse(value, out f);
            }

            else if (rdbString.Checked == true)
            {
                return true;
            }

            else if (rdbWord.Checked == true)
            {
                short sh = new short();
                return short.TryParse(value, out sh);
            }
            return false;
        }

        /// <summary>
        /// Bool has no base or byte order, so both groups are disabled. Like the other type
        /// handlers, this also runs when its radio is unchecked, because it never tests Checked.
        /// </summary>
        private void rdbBool_CheckedChanged(object sender, EventArgs e)
        {
            grpBase.Enabled = false;
            grpByteOrder.Enabled = false;
            lblCharCount.Text = string.Empty;
        }

        /// <summary>
        /// Byte, Int and Word enable the base group with all three bases and keep byte order off.
        /// </summary>
        private void rdbByte_CheckedChanged(object sender, EventArgs e)
        {
            grpBase.Enabled = true;
            rdbBin.Enabled = true;
            rdbHex.Enabled = true;
            grpByteOrder.Enabled = false;
            lblCharCount.Text = string.Empty;
        }

        private void rdbInt_CheckedChanged(object sender, EventArgs e)
        {
            grpBase.Enabled = true;
            rdbBin.Enabled = true;
            rdbHex.Enabled = true;
            grpByteOrder.Enabled = false;
            lblCharCount.Text = string.Empty;
        }

        private void rdbWord_CheckedChanged(object sender, EventArgs e)
        {
            grpBase.Enabled = true;
            rdbBin.Enabled = true;
            rdbHex.Enabled = true;
            grpByteOrder.Enabled = false;
            lblCharCount.Text = string.Empty;
        }

        private void rdbString_CheckedChanged(object sender, EventArgs e)
        {
            grpBase.Enabled = false;
            // A string is no number in a base: Dez is forced, so no hex filter or conversion applies.
            rdbDez.Checked = true;
            grpByteOrder.Enabled = false;
            // Shows the current length against m_maxChars plus a translated suffix. For example, 5
            // characters with a limit of 20 give "5/20 " followed by that text; with no limit the
            // maximum shows as -1.
            lblCharCount.Text = string.Concat(new[] { txtVorgabe.Text.Length.ToString(), "/", m_maxChars.ToString(), " ", GlobalFile.Language.GetString("*frmVDF_Vorgabe_charCount") });
        }

        /// <summary>
        /// DInt and Real allow only decimal input and turn on the byte-order group. Setting
        /// rdbDez.Checked in code raises no Click, so BaseChanged does not run and m_lastBase is
        /// not changed by this.
        /// </summary>
        private void rdbDInt_CheckedChanged(object sender, EventArgs e)
        {
            grpByteOrder.Enabled = true;
            rdbBin.Enabled = false;
            rdbHex.Enabled = false;
            rdbDez.Checked = true;
            lblCharCount.Text = string.Empty;
        }

        private void rdbReal_CheckedChanged(object sender, EventArgs e)
        {
            grpByteOrder.Enabled = true;
            rdbBin.Enabled = false;
            rdbHex.Enabled = false;
            rdbDez.Checked = true;
            lblCharCount.Text = string.Empty;
        }

        private void frmVDF_Vorgabe_FormClosing(object sender, FormClosingEventArgs e)
        {
            // Saves the form's state on every close, whether it comes from OK, Cancel or Escape.
            GlobalFile.SaveFormState(this);
        }

        private void frmVDF_Vorgabe_KeyUp(object sender, KeyEventArgs e)
        {
            // KeyPreview is set, so Escape reaches the form even while the text box has focus.
            // Close on a modally shown dialog leaves DialogResult as Cancel.
            if (e.KeyCode == Keys.Escape)
            {
                this.Close();
            }
        }

        /// <summary>
        /// The order of steps matters. Texts are translated first, then the Click handlers are
        /// attached and the saved form state restored. The start text goes into the box last, so
        /// the translation pass never touches m_currentValue.
        /// </summary>
        private void frmVDF_Vorgabe_Load(object sender, EventArgs e)
        {
            Text = GlobalFile.Language.GetString(Text);

            // Each control's Text is used as a translation key, such as "*frmVDF_Vorgabe_rdbBin".
            // Only the form's direct children and their direct children are covered, which reaches
            // the radios inside the group boxes and the text box.
            foreach (Control Ctrl in this.Controls)
            {
                Ctrl.Text = GlobalFile.Language.GetString(Ctrl.Text);
                foreach (Control ssCtrl in Ctrl.Controls)
                {
                    ssCtrl.Text = GlobalFile.Language.GetString(ssCtrl.Text);
                }
            }

            // Click, not CheckedChanged, drives the conversion: it fires for the radio the user
            // clicked, after that radio is checked, while _lastVarType and m_lastBase still hold
            // the earlier choice.
            rdbBool.Click += VarTypeChanged;
            rdbByte.Click += VarTypeChanged;
            rdbInt.Click += VarTypeChanged;
            rdbDInt.Click += VarTypeChanged;
            rdbReal.Click += VarTypeChanged;
            rdbString.Click += VarTypeChanged;
            rdbWord.Click += VarTypeChanged;
            rdbBin.Click += BaseChanged;
            rdbDez.Click += BaseChanged;
            rdbHex.Click += BaseChanged;

            GlobalFile.LoadFormState(this);

            // Set after the handlers are attached; a null start value leaves the box empty.
            txtVorgabe.Text = m_currentValue;
            txtVorgabe.Focus();

            // A positive VDFSichern in the current project shows an information message each time
            // the dialog loads.
            if (GlobalFile.glbProject.VDFSichern > 0)
            {
                Interaction.MsgBox(GlobalFile.Language.GetString("*VDFSichernAktiv"), MsgBoxStyle.Information);
            }
        }

        private void btnOK_Click(object sender, EventArgs e)
        {
            // Validation uses the current radios. On failure a message is shown and the dialog
            // stays open, and m_Vorgabe keeps its earlier value.
            if (this.checkValue(txtVorgabe.Text) == true)
            {
                this.m_Vorgabe = txtVorgabe.Text;
                DialogResult = DialogResult.OK;
                Close();
            }
            else
            {
                Interaction.MsgBox(GlobalFile.Language.GetString("*invalidPreSetting"), MsgBoxStyle.Exclamation);
            }
        }

        /// <summary>
        /// Converts the text from the previously selected base, m_lastBase, to the base of the
        /// clicked radio. The text is first validated in the old base: if it is valid it is
        /// rewritten, otherwise it is reset to "0". Clicking the base already in use returns early
        /// and changes neither the text nor the limit.
        /// </summary>
        private void BaseChanged(object sender, EventArgs e)
        {
            if (checkValue(txtVorgabe.Text, m_lastBase))
            {
                // The clicked radio is identified by its Name through late binding; a sender whose
                // name matches none of the three returns at the final else.
                string m_current = NewLateBinding.LateGet(sender, null, "Name", new object[0], null, null, null).ToString();
                if (string.Compare(m_current, "rdbBin", false) == 0)
                {
                    if (m_lastBase == ZahlenSystem.ZahlenSystem_Bin)
                    {
                        return;
                    }
                    else
                    {
                        if (m_lastBase == ZahlenSystem.ZahlenSystem_Dez)
                        {
                            // Decimal to binary: the text is read with Val, rounded and passed to
                            // Decimal2Binary as an int.
                            txtVorgabe.Text = GlobalFile.Decimal2Binary(Convert.ToInt32(Math.Round(Conversion.Val(txtVorgabe.Text))));
                        }
                        if (m_lastBase == ZahlenSystem.ZahlenSystem_Hex)
                        {
                            // Hex to binary goes through the decimal value first; for example "1F"
                            // becomes 31 before Decimal2Binary.
                            txtVorgabe.Text = GlobalFile.Decimal2Binary(Convert.ToInt32(Math.Round(Conversion.Val("&H" + txtVorgabe.Text))));
                        }
                    }
                }
                else if (string.Compare(m_current, "rdbDez", false) == 0)
                {
                    if (m_lastBase == ZahlenSystem.ZahlenSystem_Bin)
                    {
                        txtVorgabe.Text = GlobalFile.Binary2Decimal(txtVorgabe.Text).ToString();
                    }
                    if (m_lastBase == ZahlenSystem.ZahlenSystem_Dez)
                    {
                        return;
                    }
                    if (m_lastBase == ZahlenSystem.ZahlenSystem_Hex)
                    {
                        // Hex to decimal uses Val directly; for example "FF" becomes "255".
                        txtVorgabe.Text = Conversion.Val("&H" + txtVorgabe.Text).ToString();
                    }
                }
                else if (string.Compare(m_current, "rdbHex", false) == 0)
                {
                    if (m_lastBase == ZahlenSystem.ZahlenSystem_Bin)
                    {
                        // Hex text comes from Decimal2Hex, fed with the binary text's decimal
                        // value here or with the rounded decimal text below.
                        txtVorgabe.Text = GlobalFile.Decimal2Hex(GlobalFile.Binary2Decimal(txtVorgabe.Text)).ToString();
                    }

                    if (m_lastBase == ZahlenSystem.ZahlenSystem_Dez)
                    {
                        txtVorgabe.Text = GlobalFile.Decimal2Hex(Convert.ToInt32(Math.Round(Conversion.Val(txtVorgabe.Text)))).ToString();
                    }

                    if (m_lastBase == ZahlenSystem.ZahlenSystem_Hex)
                    {
                        return;
                    }
                }
                else
                {
                    return;
                }
            }
            else
            {
                // Text that is not valid in the old base is replaced by "0" and not converted; the
                // new base is still recorded below.
                txtVorgabe.Text = "0";
            }

            // The limit follows the new base radio, which is already checked when Click fires.
            // MaxLength restricts only typing, so converted text set above may be longer than the
            // limit.
            this.setMaxInputLength();

            // Records the clicked base for the next conversion.
            string cur = NewLateBinding.LateGet(sender, null, "Name", new object[0], null, null, null).ToString();
            if (string.Compare(cur, "rdbBin", false) == 0)
            {
                m_lastBase = ZahlenSystem.ZahlenSystem_Bin;
            }
            else if (string.Compare(cur, "rdbDez", false) == 0)
            {
                m_lastBase = ZahlenSystem.ZahlenSystem_Dez;
            }
            else if (string.Compare(cur, "rdbHex", false) == 0)
            {
                m_lastBase = ZahlenSystem.ZahlenSystem_Hex;
            }
        }

        /// <summary>
        /// Converts the text when the user clicks a type radio, with _lastVarType as the type the
        /// text was written for. A number becomes a String by reading its bytes as ASCII
        /// characters. A String becomes integer text for Int, Word, DInt or Real by the reverse
        /// steps. Any other switch to those four types resets the text to "0". Switching to Bool or
        /// Byte keeps the text.
        /// </summary>
        private void VarTypeChanged(object sender, EventArgs e)
        {
            int startIndex;
            int lastIndex;
            int index;
            int byteCount;
            byte swap;
            // The limit is set for the new type first; MaxLength limits only typing, so the
            // converted text below is not cut to it.
            setMaxInputLength();

            if (rdbString.Checked == true)
            {
                try
                {
                    if (txtVorgabe.Text is object && string.Compare(txtVorgabe.Text, string.Empty, false) != 0)
                    {
                        int i4 = 0;
                        // Empty text, or text that is not a whole number in int range such as
                        // "1.5", gives an empty string.
                        if (int.TryParse(txtVorgabe.Text, out i4))
                        {
                            // Int and Word values are cut to 16 bits and give 2 bytes; every other
                            // previous type gives 4. BitConverter writes them in the machine's
                            // byte order, which is little-endian on the usual platforms.
                            byte[] byteArray = (_lastVarType == VorgabeTyp.VorgabeTyp_Int || _lastVarType == VorgabeTyp.VorgabeTyp_Word) ? BitConverter.GetBytes((short)i4) : BitConverter.GetBytes(i4);
                            startIndex = 0;
                            // Swaps each adjacent byte pair. For Int 16706 (0x4142), GetBytes
                            // gives 0x42 0x41, the swap gives 0x41 0x42, and ASCII reads that as
                            // "AB". Bytes above 127 come out as '?'.
                            lastIndex = byteArray.Length - 2;
                            index = startIndex;
                            while (index <= lastIndex)
                            {
                                swap = byteArray[index];
                                byteArray[index] = byteArray[index + 1];
                                byteArray[index + 1] = swap;
                                index = index + 2;
                            }

                            if (byteArray is object && byteArray.Length > 0)
                            {
                                // Two bytes for Int and Word, four otherwise, so the string has
                                // that many characters, including trailing zero characters.
                                txtVorgabe.Text = Encoding.ASCII.GetString(byteArray);
                            }
                            else
                            {
                                txtVorgabe.Text = string.Empty;
                            }

                            byteArray = null;
                        }
                        else
                        {
                            txtVorgabe.Text = string.Empty;
                        }

                    }
                    else
                    {
                        txtVorgabe.Text = string.Empty;
                    }
                }

                catch (Exception ex)
                {
                    txtVorgabe.Text = string.Empty;
                    GlobalFile.WriteToErrorLog(ex.ToString());
                }
            }
            else if (rdbInt.Checked == true | rdbWord.Checked == true | rdbDInt.Checked == true | rdbReal.Checked == true)
            {
                // Only text from a String previous type is converted back; any other previous type
                // resets the numeric text to "0" in the else below.
                if (_lastVarType == VorgabeTyp.VorgabeTyp_String)
                {
                    try
                    {
                        // Real is handled as a 4-byte integer here, so the result is the integer
                        // value of the bytes, not a float.
                        if (rdbDInt.Checked == true | rdbReal.Checked == true)
                        {
                            byteCount = 4;
                        }
                        else
                        {
                            byteCount = 2;
                        }

                        if (txtVorgabe.Text is object && string.Compare(txtVorgabe.Text, string.Empty, false) != 0)
                        {
                            // Text longer than the type's byte count becomes "0". Each character
                            // gives one byte, and non-ASCII characters turn into '?'.
                            if (txtVorgabe.Text.Length <= byteCount)
                            {
                                var byteArray = Encoding.ASCII.GetBytes(txtVorgabe.Text);
                                startIndex = 0;
                                // Reverses the pair swap done for the String conversion. With an
                                // odd length the last byte stays in place, because the loop stops
                                // at Length - 2.
                                lastIndex = byteArray.Length - 2;
                                index = startIndex;
                                while (index <= lastIndex)
                                {
                                    swap = byteArray[index];
                                    byteArray[index] = byteArray[index + 1];
                                    byteArray[index + 1] = swap;
                                    index = index + 2;
                                }

                                if (byteArray is object)
                                {
                                    if (byteCount == 4)
                                    {
                                        if (byteArray.Length < 4)
                                        {
                                            // A short array is zero-padded by copying it into a
                                            // larger array, so BitConverter has enough bytes; only
                                            // the first 4, or 2 below, are read.
                                            byteArray = (byte[])Utils.CopyArray(byteArray, new byte[5]);
                                        }

                                        txtVorgabe.Text = BitConverter.ToInt32(byteArray, 0).ToString();
                                    }
                                    else if (byteCount == 2)
                                    {
                                        if (byteArray.Length < 2)
                                        {
                                            byteArray = (byte[])Utils.CopyArray(byteArray, new byte[3]);
                                        }

                                        // For "AB" the bytes are 0x41 0x42, swapped to 0x42 0x41,
                                        // which ToInt16 reads little-endian as 0x4142 = 16706;
                                        // this matches the String conversion above.
                                        txtVorgabe.Text = BitConverter.ToInt16(byteArray, 0).ToString();
                                    }
                                }

                                byteArray = null;
                            }
                            else
                            {
                                txtVorgabe.Text = "0";
                            }

                        }
                        else
                        {
                            txtVorgabe.Text = "0";
                        }
                    }
                    catch (Exception)
                    {
                        // Any conversion error leaves "0" in the box.
                        txtVorgabe.Text = "0";
                    }
                }
                else
                {
                    txtVorgabe.Text = "0";
                }
            }

            // Recorded last, so the conversion above still saw the previous type.
            if (rdbBool.Checked == true)
            {
                _lastVarType = VorgabeTyp.VorgabeTyp_Bool;
            }
            else if (rdbByte.Checked == true)
            {
                _lastVarType = VorgabeTyp.VorgabeTyp_Byte;
            }
            else if (rdbInt.Checked == true)
            {
                _lastVarType = VorgabeTyp.VorgabeTyp_Int;
            }
            else if (rdbDInt.Checked == true)
            {
                _lastVarType = VorgabeTyp.VorgabeTyp_DInt;
            }
            else if (rdbReal.Checked == true)
            {
                _lastVarType = VorgabeTyp.VorgabeTyp_Real;
            }
            else if (rdbString.Checked == true)
            {
                _lastVarType = VorgabeTyp.VorgabeTyp_String;
            }
            else if (rdbWord.Checked == true)
            {
                _lastVarType = VorgabeTyp.VorgabeTyp_Word;
            }
        }

        /// <summary>
        /// Sets how many characters can be typed for the checked type and base. If Byte, Int or
        /// Word is checked with no base radio checked, MaxLength keeps its old value.
        /// </summary>
        private void setMaxInputLength()
        {
            if (rdbBool.Checked == true)
            {
                txtVorgabe.MaxLength = 1;
            }
            else if (rdbByte.Checked == true)
            {
                if (rdbDez.Checked)
                {
                    // Three decimal digits cover 255, while eight binary digits and two hex digits
                    // cover one byte.
                    txtVorgabe.MaxLength = 3; 
                }
                if (rdbBin.Checked)
                {
                    txtVorgabe.MaxLength = 8;
                }

                if (rdbHex.Checked)
                {
                    txtVorgabe.MaxLength = 2;
                }
            }

            else if (rdbInt.Checked == true)
            {
                if (rdbDez.Checked)
                {
                    // Six characters fit a sign plus five digits, as in "-32768"; sixteen binary
                    // or four hex digits cover 16 bits.
                    txtVorgabe.MaxLength = 6;
                }

                if (rdbBin.Checked)
                {
                    txtVorgabe.MaxLength = 16;
                }

                if (rdbHex.Checked)
                {
                    txtVorgabe.MaxLength = 4;
                }
            }

            else if (rdbDInt.Checked == true)
            {
                // Eleven characters fit "-2147483648". DInt and Real force decimal, so no base
                // test is made.
                txtVorgabe.MaxLength = 11;
            }

            else if (rdbReal.Checked == true)
            {
                txtVorgabe.MaxLength = 14;
            }

            else if (rdbString.Checked == true)
            {
                // Uses the caller's limit when one was given, otherwise 512.
                if (m_maxChars > -1)
                {
                    txtVorgabe.MaxLength = m_maxChars;
                }
                else
                {
                    txtVorgabe.MaxLength = 512;
                }
            }

            else if (rdbWord.Checked == true)
            {

                // Word's decimal limit is five characters, one less than Int's.
                if (rdbDez.Checked)
                {
                    txtVorgabe.MaxLength = 5;
                }
                if (rdbBin.Checked)
                {
                    txtVorgabe.MaxLength = 16;
                }

                if (rdbHex.Checked)
                {
                    txtVorgabe.MaxLength = 4;
                }
            }
        }

        /// <summary>
        /// Filters each keystroke before it reaches the text box by setting Handled, first by data
        /// type and then, when Hex is checked, by the hex rules, which override the type decision.
        /// For example, with Int and Hex checked, 'B' is first rejected by the Int filter and then
        /// accepted by the hex switch.
        /// </summary>
        private void txtVorgabe_KeyPress(object sender, KeyPressEventArgs e)
        {
            // These three control characters pass without any of the checks below.
            if (e.KeyChar == 3 | e.KeyChar == 22 | e.KeyChar == 24)
            {
                e.Handled = false;
            }
            else
            {
                // Enter clicks OK at once, so the dialog may already close; the filters below
                // still run for this key.
                if (e.KeyChar == '\r')
                {
                    btnOK.PerformClick();
                }

                if (rdbBool.Checked == true)
                {
                    // Bool accepts only these keys; the self-assignment leaves the key unchanged
                    // and accepted.
                    if (e.KeyChar == '0' | e.KeyChar == '1' | e.KeyChar == '\b' | e.KeyChar == '.' | e.KeyChar == '\r')
                    {
                        e.KeyChar = e.KeyChar;
                    }
                    else
                    {
                        e.Handled = true;
                    }
                }
                else if (rdbByte.Checked == true | rdbInt.Checked == true | rdbDInt.Checked == true |rdbWord.Checked == true)
                {
                    // Integer types accept digits, backspace, '.', '-', '`' and 'a'. The text as a
                    // whole is checked only when OK is clicked.
                    if (e.KeyChar == '0' | e.KeyChar == '1' | e.KeyChar == '2' | e.KeyChar == '3' | e.KeyChar == '4' | e.KeyChar == '5' | e.KeyChar == '6' | e.KeyChar == '7' | e.KeyChar == '8' | e.KeyChar == '9' | e.KeyChar == '`' | e.KeyChar == 'a' | e.KeyChar == '\b' | e.KeyChar == '.' | e.KeyChar == '-')
                    {
                        e.KeyChar = e.KeyChar;
                    }
                    else
                    {
                        e.Handled = true;
                    }
                }
                else if (rdbReal.Checked == true)
                {
                    // Real adds 'E' for exponents to the integer key set.
                    if (e.KeyChar == '0' | e.KeyChar == '1' | e.KeyChar == '2' | e.KeyChar == '3' | e.KeyChar == '4' | e.KeyChar == '5' | e.KeyChar == '6' | e.KeyChar == '7' | e.KeyChar == '8' | e.KeyChar == '9' | e.KeyChar == '`' | e.KeyChar == 'a' | e.KeyChar == '\b' | e.KeyChar == 'E' | e.KeyChar == '.' | e.KeyChar == '-' | e.KeyChar == '.')
                    {
                        e.KeyChar = e.KeyChar;
                    }
                    else
                    {
                        e.Handled = true;
                    }
                }
                else if (rdbString.Checked == true)
                {
                    // KeyPress fires before the key changes the text, so this count is the length
                    // without the key just pressed.
                    lblCharCount.Text = string.Concat(new[] { txtVorgabe.Text.Length.ToString(), "/", m_maxChars.ToString(), " ", GlobalFile.Language.GetString("*frmVDF_Vorgabe_charCount") });
                }


                // Hex accepts uppercase A to F only, besides digits, backspace, '-', '.', '`' and
                // 'a'. Every other key, Enter included, is suppressed.
                if (rdbHex.Checked == true)
                {
                    switch (e.KeyChar)
                    {
                        case '\b':
                        case '-':
                        case '.':
                        case '0':
                        case '1':
                        case '2':
                        case '3':
                        case '4':
                        case '5':
                        case '6':
                        case '7':
                        case '8':
                        case '9':
                        case 'A':
                        case 'B':
                        case 'C':
                        case 'D':
                        case 'E':
                        case 'F':
                        case '`':
                        case 'a':
                            {
                                e.Handled = false;
                                break;
                            }

                        default:
                            {
                                e.Handled = true;
                                break;
                            }
                    }
                }
            }
        }

        private void txtVorgabe_TextChanged_1(object sender, EventArgs e)
        {

        }
    }
}
