/*
 * Shows and edits the message-system settings held in GlobalFile.glbProject: log folders and
 * targets, PV address fields, collection ranges, language, and sixteen named line areas with two
 * colors each. On load it translates control captions, wires shared handlers to the area, address
 * and color controls, and fills the language list. It then copies the project values into the
 * controls through loadSettings and restores the saved window state. OK marks the project as
 * changed, runs storeSettings and closes, while Cancel and Escape close without storing. The
 * closing handler saves the window state and may offer to switch the Melde flag on.
 */
using System;
using System.Windows.Forms;
using System.ComponentModel;
using System.Runtime.CompilerServices;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;

namespace ValvoTra
{
    public partial class frmOption_MeldeSystem : System.Windows.Forms.Form
    {
        #region " UI "
        /// <summary>
        /// Backing field for btnMeldeTexte; the property below is the only place its Click handler
        /// is attached or removed.
        /// </summary>
        [AccessedThroughProperty("btnMeldeTexte")]
        private Button _btnMeldeTexte;

        /// <summary>
        /// loadSettings presets both folder dialogs' SelectedPath to the stored folders, so each
        /// dialog opens at the current value.
        /// </summary>
        private System.Windows.Forms.FolderBrowserDialog _fbdMeldeOrdner;
        private System.Windows.Forms.FolderBrowserDialog _fbdArchivOrdner;
        private System.Windows.Forms.TextBox _txtArchivOrdner;
        private System.Windows.Forms.CheckBox _chkBildMeldung;
        private System.Windows.Forms.CheckBox _chkAkMeldung;
        private System.Windows.Forms.TextBox _txtBildMeldung;
        private System.Windows.Forms.TextBox _txtAkMeldung;
        /// <summary>
        /// Area controls are numbered 1 to 16, four per page of tabAreas. Row n has Bez, Von and
        /// Bis text boxes and Vg and Hg color buttons, and loadSettings fills it from index n-1 of
        /// MeldeBezBereich, MeldeVonZeile, MeldeBisZeile, MeldeVGFarbe and MeldeHGFarbe.
        /// </summary>
        private System.Windows.Forms.TabControl _tabAreas;
        private System.Windows.Forms.Button _btnHg4;
        private System.Windows.Forms.Button _btnHg3;
        private System.Windows.Forms.Button _btnHg2;
        private System.Windows.Forms.Button _btnHg1;
        private System.Windows.Forms.Button _btnVg4;
        private System.Windows.Forms.Button _btnVg3;
        private System.Windows.Forms.Button _btnVg2;
        private System.Windows.Forms.Button _btnVg1;
        private System.Windows.Forms.TextBox _txtBis4;
        private System.Windows.Forms.TextBox _txtBis3;
        private System.Windows.Forms.TextBox _txtBis2;
        private System.Windows.Forms.TextBox _txtBis1;
        private System.Windows.Forms.TextBox _txtVon4;
        private System.Windows.Forms.TextBox _txtVon3;
        private System.Windows.Forms.TextBox _txtVon2;
        private System.Windows.Forms.TextBox _txtVon1;
        private System.Windows.Forms.TextBox _txtBez4;
        private System.Windows.Forms.TextBox _txtBez3;
        private System.Windows.Forms.TextBox _txtBez2;
        private System.Windows.Forms.TextBox _txtBez1;
        private System.Windows.Forms.Button _btnHg8;
        private System.Windows.Forms.Button _btnHg7;
        private System.Windows.Forms.Button _btnHg6;
        private System.Windows.Forms.Button _btnHg5;
        private System.Windows.Forms.Button _btnVg8;
        private System.Windows.Forms.Button _btnVg7;
        private System.Windows.Forms.Button _btnVg6;
        private System.Windows.Forms.Button _btnVg5;
        private System.Windows.Forms.TextBox _txtBis8;
        private System.Windows.Forms.TextBox _txtBis7;
        private System.Windows.Forms.TextBox _txtBis6;
        private System.Windows.Forms.TextBox _txtBis5;
        private System.Windows.Forms.TextBox _txtVon8;
        private System.Windows.Forms.TextBox _txtVon7;
        private System.Windows.Forms.TextBox _txtVon6;
        private System.Windows.Forms.TextBox _txtVon5;
        private System.Windows.Forms.TextBox _txtBez8;
        private System.Windows.Forms.TextBox _txtBez7;
        private System.Windows.Forms.TextBox _txtBez6;
        private System.Windows.Forms.TextBox _txtBez5;
        private System.Windows.Forms.Button _btnHg12;
        private System.Windows.Forms.Button _btnHg11;
        private System.Windows.Forms.Button _btnHg10;
        private System.Windows.Forms.Button _btnHg9;
        private System.Windows.Forms.Button _btnVg12;
        internal virtual System.Windows.Forms.Button btnVg11 { get; set; }
        internal virtual System.Windows.Forms.Button btnVg10 { get; set; }
        internal virtual System.Windows.Forms.Button btnVg9 { get; set; }
        internal virtual System.Windows.Forms.TextBox txtBis12 { get; set; }
        internal virtual System.Windows.Forms.TextBox txtBis11 { get; set; }
        internal virtual System.Windows.Forms.TextBox txtBis10 { get; set; }
        internal virtual System.Windows.Forms.TextBox txtBis9 { get; set; }
        internal virtual System.Windows.Forms.TextBox txtVon12 { get; set; }
        internal virtual System.Windows.Forms.TextBox txtVon11 { get; set; }
        internal virtual System.Windows.Forms.TextBox txtVon10 { get; set; }
        internal virtual System.Windows.Forms.TextBox txtVon9 { get; set; }
        internal virtual System.Windows.Forms.TextBox txtBez12 { get; set; }
        internal virtual System.Windows.Forms.TextBox txtBez11 { get; set; }
        internal virtual System.Windows.Forms.TextBox txtBez10 { get; set; }
        internal virtual System.Windows.Forms.TextBox txtBez9 { get; set; }
        internal virtual System.Windows.Forms.Button btnHg16 { get; set; }
        internal virtual System.Windows.Forms.Button btnHg15 { get; set; }
        internal virtual System.Windows.Forms.Button btnHg14 { get; set; }
        internal virtual System.Windows.Forms.Button btnHg13 { get; set; }
        internal virtual System.Windows.Forms.Button btnVg16 { get; set; }
        internal virtual System.Windows.Forms.Button btnVg15 { get; set; }
        internal virtual System.Windows.Forms.Button btnVg14 { get; set; }
        internal virtual System.Windows.Forms.Button btnVg13 { get; set; }
        internal virtual System.Windows.Forms.TextBox txtBis16 { get; set; }
        internal virtual System.Windows.Forms.TextBox txtBis15 { get; set; }
        internal virtual System.Windows.Forms.TextBox txtBis14 { get; set; }
        internal virtual System.Windows.Forms.TextBox txtBis13 { get; set; }
        internal virtual System.Windows.Forms.TextBox txtVon16 { get; set; }
        internal virtual System.Windows.Forms.TextBox txtVon15 { get; set; }
        internal virtual System.Windows.Forms.TextBox txtVon14 { get; set; }
        internal virtual System.Windows.Forms.TextBox txtVon13 { get; set; }
        internal virtual System.Windows.Forms.TextBox txtBez16 { get; set; }
        internal virtual System.Windows.Forms.TextBox txtBez15 { get; set; }
        internal virtual System.Windows.Forms.TextBox txtBez14 { get; set; }
        internal virtual System.Windows.Forms.TextBox txtBez13 { get; set; }
        /// <summary>
        /// Each of these checkboxes pairs with a PV text box; loadSettings checks it exactly when
        /// the matching project PV has a BitAnzahl above zero.
        /// </summary>
        internal virtual System.Windows.Forms.CheckBox chkMeldeBits { get; set; }
        internal virtual System.Windows.Forms.CheckBox chkQuittBits { get; set; }
        internal virtual System.Windows.Forms.CheckBox chkRückAdr { get; set; }
        internal virtual System.Windows.Forms.CheckBox chkSammelAdr { get; set; }
        internal virtual System.Windows.Forms.TextBox txtQuittBits { get; set; }
        internal virtual System.Windows.Forms.TextBox txtRückAdr { get; set; }
        internal virtual System.Windows.Forms.TextBox txtSammelVon { get; set; }
        internal virtual System.Windows.Forms.TextBox txtSammelBis { get; set; }
        internal virtual System.Windows.Forms.CheckBox chkFernSammel { get; set; }
        internal virtual System.Windows.Forms.TextBox txtSammelAdr { get; set; }
        internal virtual System.Windows.Forms.TextBox txtFernSammel { get; set; }
        /// <summary>
        /// cmbSprache gets a current-language entry at index 0 followed by 256 numbered entries, so
        /// its index lines up with the stored MeldeSprache value; cmbDatabase is matched by item
        /// text against the stored connection name.
        /// </summary>
        internal virtual System.Windows.Forms.ComboBox cmbDatabase { get; set; }
        internal virtual System.Windows.Forms.ComboBox cmbSprache { get; set; }
        internal virtual System.Windows.Forms.CheckBox chkPrinter { get; set; }

        /// <summary>
        /// Assigning a button moves the btnMeldeTexte_Click subscription from the old button to the
        /// new one. Assigning the same button again leaves it with one subscription, because the
        /// handler is removed before it is added back.
        /// </summary>
        internal virtual Button btnMeldeTexte
        {
            get { return _btnMeldeTexte; }
            // Synchronized locks on the form instance, so two threads assigning this property run
            // one after the other.
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                // A freshly built delegate can still unsubscribe the earlier one, because
                // delegates compare equal when their target and method match.
                EventHandler eventHandler = new EventHandler(btnMeldeTexte_Click);
                if (_btnMeldeTexte != null)
                {
                    _btnMeldeTexte.Click -= eventHandler;
                }

                _btnMeldeTexte = value;
                if (_btnMeldeTexte != null)
                {
                    _btnMeldeTexte.Click += eventHandler;
                }
            }
        }
        #endregion

        /// <summary>
        /// Runs on every Close path shown here (OK, Cancel and Escape), and e.Cancel is never set,
        /// so the form always closes. The window state is saved before any prompt appears. Because
        /// btnOK_Click calls storeSettings before Close, anything that method writes to the project
        /// is already in place when the check below runs.
        /// </summary>
        private void frmOption_MeldeSystem_FormClosing(object sender, System.Windows.Forms.FormClosingEventArgs e)
        {
            MsgBoxResult Result;

            // Save position
            GlobalFile.SaveFormState(this, "");

            // Asks only when message bits are configured (BitAnzahl above zero) while the Melde
            // flag is still 0.
            if (GlobalFile.glbProject.MeldeBits_PV.BitAnzahl > 0 && GlobalFile.glbProject.Melde == 0)
            {
                Result = Interaction.MsgBox(GlobalFile.Language.GetString("*Mel_not_activated") + "\r\n\r\n" + GlobalFile.Language.GetString("*Mel_activate_now"),
                            MsgBoxStyle.Information | MsgBoxStyle.YesNo);
                // Yes sets Melde to 1. No leaves the project untouched and the form still closes.
                if (Result == MsgBoxResult.Yes)
                {
                    GlobalFile.glbProject.Melde = 1;
                }
            }
        }

        /// <summary>
        /// hlpevent is not read, so every help request on this form goes to the same CallHelp value
        /// wherever it started.
        /// </summary>
        private void frmOption_MeldeSystem_HelpRequested(object sender, System.Windows.Forms.HelpEventArgs hlpevent)
        {
            GlobalFile.CallHelp(this, 7250);
        }

        private void frmOption_MeldeSystem_KeyPress(object sender, System.Windows.Forms.KeyPressEventArgs e)
        {
        }

        /// <summary>
        /// Close raises FormClosing, so Escape acts like Cancel: nothing is stored, but the window
        /// state is saved and the activation prompt may still appear.
        /// </summary>
        private void frmOption_MeldeSystem_KeyUp(object sender, System.Windows.Forms.KeyEventArgs e)
        {
            if (e.KeyCode == Keys.Escape)
            {
                this.Close();
            }
        }

        /// <summary>
        /// The order of steps matters. Captions are translated before loadSettings, so loaded
        /// values such as folder paths are never passed through GetString. The language list is
        /// filled before loadSettings checks MeldeSprache against its Count. GetDBConnections runs
        /// before loadSettings searches cmbDatabase.Items. LoadFormState comes last, after all
        /// controls are filled.
        /// </summary>
        private void frmOption_MeldeSystem_Load(object sender, System.EventArgs e)
        {
            CALROZO_Version VersionCALROZO;
            int Index;

            this.Text = GlobalFile.Language.GetString(this.Text);

            // Each control's Text is replaced by its translation, down to four levels below the
            // form, such as the tab control, a tab page, a group on it and a box in that group.
            // Controls nested deeper keep their design-time Text.
            foreach (Control _ControlCollection in this.Controls)
            {
                _ControlCollection.Text = GlobalFile.Language.GetString(_ControlCollection.Text);
                foreach (Control _ControlCollection2 in _ControlCollection.Controls)
                {
                    _ControlCollection2.Text = GlobalFile.Language.GetString(_ControlCollection2.Text);
                    foreach (Control _ControlCollection3 in _ControlCollection2.Controls)
                    {
                        _ControlCollection3.Text = GlobalFile.Language.GetString(_ControlCollection3.Text);
                        foreach (Control _ControlCollection4 in _ControlCollection3.Controls)
                        {
                            _ControlCollection4.Text = GlobalFile.Language.GetString(_ControlCollection4.Text);
                        }
                    }
                }
            }

            VersionCALROZO = GlobalFile.glbProject.CALROZOVersion;
            // The MGD file logging option is not available for CALROZO_DotNetCompactPlus.
            switch (VersionCALROZO)
            {
                // chkMGD is disabled here before loadSettings runs. loadSettings can still tick it
                // when bit 2 of MeldeProtoDatei is set, because Enabled blocks only the user, not
                // code.
                case CALROZO_Version.CALROZO_DotNetCompactPlus:
                    this.chkMGD.Enabled = false;
                    break;
            }

            // Index 0 to 15 selects control number Index+1 on page Index/4. For example, Index 6
            // finds txtVon7, txtBis7, btnVg7 and btnHg7 on TabPages[1]. Controls[name] searches
            // only the page's direct children and returns null when nothing matches, so a renamed
            // or moved control makes the += throw.
            for (Index = 0; Index <= 15; Index++)
            {
                this.tabAreas.TabPages[Index / 4].Controls["txtVon" + (Index + 1).ToString()].TextChanged += detectAreaCollisions;
                this.tabAreas.TabPages[Index / 4].Controls["txtBis" + (Index + 1).ToString()].TextChanged += detectAreaCollisions;
                this.tabAreas.TabPages[Index / 4].Controls["btnVg" + (Index + 1).ToString()].Click += btnColor_Click;
                this.tabAreas.TabPages[Index / 4].Controls["btnHg" + (Index + 1).ToString()].Click += btnColor_Click;
            }

            // These address boxes share PV_Click, which tells them apart by sender.
            txtMeldeBits.Click += PV_Click;
            txtRückAdr.Click += PV_Click;
            txtQuittBits.Click += PV_Click;
            txtSammelAdr.Click += PV_Click;
            txtFernSammel.Click += PV_Click;
            txtAkMeldung.Click += PV_Click;
            txtBildMeldung.Click += PV_Click;

            // The checkboxes paired with those boxes share chkBox_Click in the same way.
            chkMeldeBits.Click += chkBox_Click;
            chkRückAdr.Click += chkBox_Click;
            chkQuittBits.Click += chkBox_Click;
            chkSammelAdr.Click += chkBox_Click;
            chkFernSammel.Click += chkBox_Click;
            chkAkMeldung.Click += chkBox_Click;
            chkBildMeldung.Click += chkBox_Click;

            // set up keydown and validating events for all TextBoxes contained in tabAreas:
            for (Index = 1; Index <= 16; Index++)
            {
                // Matching is by name prefix, so every TextBox on a tab page whose name starts
                // with txtVon or txtBis gets the digit-only key filter and the range check on
                // leaving.
                foreach (TabPage Page in this.tabAreas.TabPages)
                {
                    foreach (Control Ctl in Page.Controls)
                    {
                        if (Ctl is TextBox)
                        {
                            if (Ctl.Name.StartsWith("txtVon") | Ctl.Name.StartsWith("txtBis"))
                            {
                                TextBox tb = (TextBox)Ctl;
                                tb.KeyDown += TextBoxKeyDown;
                                tb.Validating += TextBoxValidating;
                            }
                        }
                    }
                }
            }

            // now we have to do it for the remaining txtSammelVon and txtSammelBis:
            txtSammelVon.KeyDown += TextBoxKeyDown;
            // txtSammelVon and txtSammelBis sit outside tabAreas, so they get the same two
            // handlers here.
            txtSammelVon.Validating += TextBoxValidating;
            txtSammelBis.KeyDown += TextBoxKeyDown;
            txtSammelBis.Validating += TextBoxValidating;

            // Index 0 is the current-language entry and indexes 1 to 256 read "Language 1" to
            // "Language 256", 257 items in all.
            cmbSprache.Items.Add(GlobalFile.Language.GetString("*CurrentLanguage"));

            for (Index = 1; Index <= 256; Index++)
            {
                cmbSprache.Items.Add(GlobalFile.Language.GetString("*Language") + " " + Index.ToString());
            }

            // loadSettings finds the stored database by searching cmbDatabase.Items, so a
            // connection not in the combo at this point cannot be preselected.
            GetDBConnections();
            loadSettings();
            GlobalFile.LoadFormState(this, "");
        }

        /// <summary>
        /// KeyCode holds no modifier flags, so the check looks only at the base key. Every key
        /// except the digits on the main row and on the numpad, Back, Delete, Left and Right is
        /// swallowed. Text that arrives another way, such as by pasting, is left for
        /// TextBoxValidating.
        /// </summary>
        private void TextBoxKeyDown(object sender, KeyEventArgs e)
        {
            Keys k = e.KeyCode;
            // based on  the internal valuse of Keys., we find which keys we want to ignore and exit otherwise
            if (((k < global::System.Windows.Forms.Keys.D0) || (k > global::System.Windows.Forms.Keys.D9)) && // ignore numbers
                ((k < global::System.Windows.Forms.Keys.NumPad0) || (k > global::System.Windows.Forms.Keys.NumPad9)) && // ignore numpad numbers
                (k != System.Windows.Forms.Keys.Back) && // ignore back key
                (k != System.Windows.Forms.Keys.Delete) && // ignore del key
                (k != System.Windows.Forms.Keys.Left) && // ignore left arrow
                (k != System.Windows.Forms.Keys.Right)) // ignore right arrow
                e.SuppressKeyPress = true;
        }

        /// <summary>
        /// Clamps only the upper bound and never sets e.Cancel, so focus always moves on. Examples:
        /// "" or "abc" become "0", "5000" becomes "4096", and "120" is kept. Only the upper bound
        /// is enforced, so a parsable value below zero is kept as typed.
        /// </summary>
        private void TextBoxValidating(object sender, CancelEventArgs e)
        {
            if (sender is TextBox)
            {
                TextBox tb = (TextBox)sender;
                int val;
                if (!int.TryParse(tb.Text, out val))
                    tb.Text = "0";
                else if (val > 4096)
                    tb.Text = "4096";
            }
        }

        /// <summary>
        /// The project is marked as changed whenever OK is pressed, without comparing old and new
        /// values. storeSettings runs before Close, so the closing handler sees the project as it
        /// is after storing.
        /// </summary>
        private void btnOK_Click(object sender, System.EventArgs e)
        {
            GlobalFile.SetChangeFlag(true);

            storeSettings();
            Close();
        }

        /// <summary>
        /// Cancel does not call storeSettings, so edits made in the controls, including colors held
        /// on the buttons, are dropped; the closing handler still runs.
        /// </summary>
        private void btnCancel_Click(object sender, System.EventArgs e)
        {
            Close();
        }

        /// <summary>
        /// On OK the chosen path goes into the text box only. A cancelled dialog leaves the text
        /// box as it was.
        /// </summary>
        private void btnMeldeOrdner_Click(object sender, System.EventArgs e)
        {
            if (fbdMeldeOrdner.ShowDialog() == DialogResult.OK)
            {
                txtMeldeOrdner.Text = fbdMeldeOrdner.SelectedPath;
            }
        }

        private void btnArchiv_Click(object sender, System.EventArgs e)
        {
            if (fbdArchivOrdner.ShowDialog() == DialogResult.OK)
            {
                txtArchivOrdner.Text = fbdArchivOrdner.SelectedPath;
            }
        }

        /// <summary>
        /// One handler serves all Vg and Hg buttons. The button's own BackColor holds the chosen
        /// color until OK stores the settings.
        /// </summary>
        private void btnColor_Click(object sender, EventArgs e)
        {
            Button btnThis = (Button)sender;
            CustomColorDialog frmColorSel;

            // The dialog starts at the button's current color, so cancelling it leaves that color
            // unchanged.
            frmColorSel = new CustomColorDialog(btnThis.BackColor, false);
            if (frmColorSel.ShowDialog() == DialogResult.OK)
                btnThis.BackColor = frmColorSel.SelectedColor;
            // The dialog is disposed whether or not a color was chosen, so each click builds and
            // frees its own instance.
            frmColorSel.Dispose();
        }

        #region " Private Subs "
        /// <summary>
        /// Copies project values into the controls with no range or null checks on the area arrays,
        /// so it expects at least sixteen entries in each of them.
        /// </summary>
        private void loadSettings()
        {
            this.txtMeldeOrdner.Text = GlobalFile.glbProject.Meldeordner;
            this.fbdMeldeOrdner.SelectedPath = GlobalFile.glbProject.Meldeordner;

            this.txtArchivOrdner.Text = GlobalFile.glbProject.MeldeArchiv;
            this.fbdArchivOrdner.SelectedPath = GlobalFile.glbProject.MeldeArchiv;

            // Because this is an else-if chain, only the lowest set bit ticks a box. For example,
            // MeldeProtoDatei 6 (2|4) ticks chkMGD but not chkDatabase. Boxes are only ever set to
            // true here, never to false.
            if ((GlobalFile.glbProject.MeldeProtoDatei & 1) != 0)
                this.chkASCII.Checked = true;
            else if ((GlobalFile.glbProject.MeldeProtoDatei & 2) != 0)
                this.chkMGD.Checked = true;
            else if ((GlobalFile.glbProject.MeldeProtoDatei & 4) != 0)
                this.chkDatabase.Checked = true;

            // Only the value 1 ticks chkPrinter; any other value leaves it as designed.
            if (GlobalFile.glbProject.MeldeProtoDrucker == 1)
                this.chkPrinter.Checked = true;

            // A null or empty stored connection, or an empty combo, leaves the selection as it is.
            if ((GlobalFile.glbProject.MeldeDBConnection != null) && (GlobalFile.glbProject.MeldeDBConnection != string.Empty) && (cmbDatabase.Items != null) && (cmbDatabase.Items.Count > 0))
            {
                for (int i = 0, loopTo = cmbDatabase.Items.Count - 1; i <= loopTo; i++)
                {
                    // The comparison ignores case, and the first matching item wins.
                    if ((cmbDatabase.Items[i] != null) && (string.Compare(GlobalFile.glbProject.MeldeDBConnection, cmbDatabase.Items[i].ToString(), true) == 0))
                    {
                        cmbDatabase.SelectedIndex = i;
                        break;
                    }
                }
            }

            // The database option is offered only for these four CALROZO versions. There the combo
            // follows the checkbox loaded above, so loading the logging flags must come before
            // this switch. Every other version disables both.
            switch (GlobalFile.glbProject.CALROZOVersion)
            {
                case CALROZO_Version.CALROZO_DotNetCompact:
                case CALROZO_Version.CALROZO_DotNetCompactPlus:
                case CALROZO_Version.CALROZO_DotNet:
                case CALROZO_Version.CALROZO_DotNetPlus:
                    this.chkDatabase.Enabled = true;
                    this.cmbDatabase.Enabled = this.chkDatabase.Checked;
                    break;
                default:
                    this.chkDatabase.Enabled = false;
                    this.cmbDatabase.Enabled = false;
                    break;
            }

            // Each address box shows its PV as text built by MakeStringFromPV, whether or not that
            // PV has any bits.
            txtMeldeBits.Text = GlobalFile.MakeStringFromPV(GlobalFile.glbProject.MeldeBits_PV);
            txtQuittBits.Text = GlobalFile.MakeStringFromPV(GlobalFile.glbProject.MeldeQuittierung_PV);
            txtRückAdr.Text = GlobalFile.MakeStringFromPV(GlobalFile.glbProject.MeldeRückmeldung_PV);
            txtSammelAdr.Text = GlobalFile.MakeStringFromPV(GlobalFile.glbProject.MeldeSammelMeldung_PV);
            txtFernSammel.Text = GlobalFile.MakeStringFromPV(GlobalFile.glbProject.MeldeFernSammelquittierung_PV);

            // A box is ticked exactly when its PV has a BitAnzahl above zero, so a PV with zero
            // bits shows as off.
            chkMeldeBits.Checked = (GlobalFile.glbProject.MeldeBits_PV.BitAnzahl > 0);
            chkQuittBits.Checked = (GlobalFile.glbProject.MeldeQuittierung_PV.BitAnzahl > 0);
            chkRückAdr.Checked = (GlobalFile.glbProject.MeldeRückmeldung_PV.BitAnzahl > 0);
            chkSammelAdr.Checked = (GlobalFile.glbProject.MeldeSammelMeldung_PV.BitAnzahl > 0);
            chkFernSammel.Checked = (GlobalFile.glbProject.MeldeFernSammelquittierung_PV.BitAnzahl > 0);

            // The collection range is shown as plain numbers, which the digit-only filter and the
            // 0 to 4096 check then guard when edited.
            txtSammelVon.Text = Conversions.ToString(GlobalFile.glbProject.MeldeSammelVon);
            txtSammelBis.Text = Conversions.ToString(GlobalFile.glbProject.MeldeSammelBis);

            txtBildMeldung.Text = GlobalFile.MakeStringFromPV(GlobalFile.glbProject.MeldeBildMeldung_PV);
            txtAkMeldung.Text = GlobalFile.MakeStringFromPV(GlobalFile.glbProject.MeldeAkustikMeldung_PV);

            chkBildMeldung.Checked = (GlobalFile.glbProject.MeldeBildMeldung_PV.BitAnzahl > 0);
            chkAkMeldung.Checked = (GlobalFile.glbProject.MeldeAkustikMeldung_PV.BitAnzahl > 0);

            // An out-of-range value, such as -1 or 257 with 257 items, leaves no language
            // selected.
            if (GlobalFile.glbProject.MeldeSprache >= 0 & GlobalFile.glbProject.MeldeSprache < cmbSprache.Items.Count)
                cmbSprache.SelectedIndex = GlobalFile.glbProject.MeldeSprache;

            // Page one covers areas 1 to 4 from array indexes 0 to 3. The blocks below repeat this
            // for areas 5 to 8, 9 to 12 and 13 to 16.
            txtBez1.Text = GlobalFile.glbProject.MeldeBezBereich[0];
            txtBez2.Text = GlobalFile.glbProject.MeldeBezBereich[1];
            txtBez3.Text = GlobalFile.glbProject.MeldeBezBereich[2];
            txtBez4.Text = GlobalFile.glbProject.MeldeBezBereich[3];
            txtVon1.Text = GlobalFile.glbProject.MeldeVonZeile[0].ToString();
            txtVon2.Text = GlobalFile.glbProject.MeldeVonZeile[1].ToString();
            txtVon3.Text = GlobalFile.glbProject.MeldeVonZeile[2].ToString();
            txtVon4.Text = GlobalFile.glbProject.MeldeVonZeile[3].ToString();
            txtBis1.Text = GlobalFile.glbProject.MeldeBisZeile[0].ToString();
            txtBis2.Text = GlobalFile.glbProject.MeldeBisZeile[1].ToString();
            txtBis3.Text = GlobalFile.glbProject.MeldeBisZeile[2].ToString();
            txtBis4.Text = GlobalFile.glbProject.MeldeBisZeile[3].ToString();

            txtBez5.Text = GlobalFile.glbProject.MeldeBezBereich[4];
            txtBez6.Text = GlobalFile.glbProject.MeldeBezBereich[5];
            txtBez7.Text = GlobalFile.glbProject.MeldeBezBereich[6];
            txtBez8.Text = GlobalFile.glbProject.MeldeBezBereich[7];
            txtVon5.Text = GlobalFile.glbProject.MeldeVonZeile[4].ToString();
            txtVon6.Text = GlobalFile.glbProject.MeldeVonZeile[5].ToString();
            txtVon7.Text = GlobalFile.glbProject.MeldeVonZeile[6].ToString();
            txtVon8.Text = GlobalFile.glbProject.MeldeVonZeile[7].ToString();
            txtBis5.Text = GlobalFile.glbProject.MeldeBisZeile[4].ToString();
            txtBis6.Text = GlobalFile.glbProject.MeldeBisZeile[5].ToString();
            txtBis7.Text = GlobalFile.glbProject.MeldeBisZeile[6].ToString();
            txtBis8.Text = GlobalFile.glbProject.MeldeBisZeile[7].ToString();

            txtBez9.Text = GlobalFile.glbProject.MeldeBezBereich[8];
            txtBez10.Text = GlobalFile.glbProject.MeldeBezBereich[9];
            txtBez11.Text = GlobalFile.glbProject.MeldeBezBereich[10];
            txtBez12.Text = GlobalFile.glbProject.MeldeBezBereich[11];
            txtVon9.Text = GlobalFile.glbProject.MeldeVonZeile[8].ToString();
            txtVon10.Text = GlobalFile.glbProject.MeldeVonZeile[9].ToString();
            txtVon11.Text = GlobalFile.glbProject.MeldeVonZeile[10].ToString();
            txtVon12.Text = GlobalFile.glbProject.MeldeVonZeile[11].ToString();
            txtBis9.Text = GlobalFile.glbProject.MeldeBisZeile[8].ToString();
            txtBis10.Text = GlobalFile.glbProject.MeldeBisZeile[9].ToString();
            txtBis11.Text = GlobalFile.glbProject.MeldeBisZeile[10].ToString();
            txtBis12.Text = GlobalFile.glbProject.MeldeBisZeile[11].ToString();

            txtBez13.Text = GlobalFile.glbProject.MeldeBezBereich[12];
            txtBez14.Text = GlobalFile.glbProject.MeldeBezBereich[13];
            txtBez15.Text = GlobalFile.glbProject.MeldeBezBereich[14];
            txtBez16.Text = GlobalFile.glbProject.MeldeBezBereich[15];
            txtVon13.Text = GlobalFile.glbProject.MeldeVonZeile[12].ToString();
            txtVon14.Text = GlobalFile.glbProject.MeldeVonZeile[13].ToString();
            txtVon15.Text = GlobalFile.glbProject.MeldeVonZeile[14].ToString();
            txtVon16.Text = GlobalFile.glbProject.MeldeVonZeile[15].ToString();
            txtBis13.Text = GlobalFile.glbProject.MeldeBisZeile[12].ToString();
            txtBis14.Text = GlobalFile.glbProject.MeldeBisZeile[13].ToString();
            txtBis15.Text = GlobalFile.glbProject.MeldeBisZeile[14].ToString();
            txtBis16.Text = GlobalFile.glbProject.MeldeBisZeile[15].ToString();

            // Stored colors are integers that Int2Color turns into the buttons' BackColor, which
            // btnColor_Click later reads and changes.
            btnVg1.BackColor = GlobalFile.Int2Color(GlobalFile.glbProject.MeldeVGFarbe[0]);
            btnVg2.BackColor = GlobalFile.Int2Color(GlobalFile.glbProject.MeldeVGFarbe[1]);
            btnVg3.BackColor = GlobalFile.Int2Color(GlobalFile.glbProject.MeldeVGFarbe[2]);
            btnVg4.BackColor = GlobalFile.Int2Color(GlobalFile.glbProject.MeldeVGFarbe[3]);
            btnHg1.BackColor = GlobalFile.Int2Color(GlobalFile.glbProject.MeldeHGFarbe[0]);
            btnHg2.BackColor = GlobalFile.Int2Color(GlobalFile.glbProject.MeldeHGFarbe[1]);
            btnHg3.BackColor = GlobalFile.Int2Color(GlobalFile.glbProject.MeldeHGFarbe[2]);
            btnHg4.BackColor = GlobalFile.Int2Color(GlobalFile.glbProject.MeldeHGFarbe[3]);

            btnVg5.BackColor = GlobalFile.Int2Color(GlobalFile.glbProject.MeldeVGFarbe[4]);
            btnVg6.BackColor = GlobalFile.Int2Color(GlobalFile.glbProject.MeldeVGFarbe[5]);
            btnVg7.BackColor = GlobalFile.Int2Color(GlobalFile.glbProject.MeldeVGFarbe[6]);
            btnVg8.BackColor = GlobalFile.Int2Color(GlobalFile.glbProject.MeldeVGFarbe[7]);
            btnHg5.BackColor = GlobalFile.Int2Color(GlobalFile.glbProject.MeldeHGFarbe[4]);
            btnHg6.BackColor = GlobalFile.Int2Color(GlobalFile.glbProject.MeldeHGFarbe[5]);
            btnHg7.BackColor = GlobalFile.Int2Color(GlobalFile.glbProject.MeldeHGFarbe[6]);
            btnHg8.BackColor = GlobalFile.Int2Color(GlobalFile.glbProject.MeldeHGFarbe[7]);

            btnVg9.BackColor = GlobalFile.Int2Color(GlobalFile.glbProject.MeldeVGFarbe[8]);
            btnVg10.BackColor = GlobalFile.Int2Color(GlobalFile.glbProject.MeldeVGFarbe[9]);
            btnVg11.BackColor = GlobalFile.Int2Color(GlobalFile.glbProject.MeldeVGFarbe[10]);
            btnVg12.BackColor = GlobalFile.Int2Color(GlobalFile.glbProject.MeldeVGFarbe[11]);
            btnHg9.BackColor = GlobalFile.Int2Color(GlobalFile.glbProject.MeldeHGFarbe[8]);
            btnHg10.BackColor = GlobalFile.Int2Color(GlobalFile.glbProject.MeldeHGFarbe[9]);
            btnHg11.BackColor = GlobalFile.Int2Color(GlobalFile.glbProject.MeldeHGFarbe[10]);
            btnHg12.BackColor = GlobalFile.Int2Color(GlobalFile.glbProject.MeldeHGFarbe[11]);

            btnVg13.BackColor = GlobalFile.Int2Color(GlobalFile.glbProject.MeldeVGFarbe[12]);
            btnVg14.BackColor = GlobalFile.Int2Color(GlobalFile.glbProject.MeldeVGFarbe[13]);
            btnVg15.BackColor = GlobalFile.Int2Color(GlobalFile.glbProject.MeldeVGFarbe[14]);
            btnVg16.BackColor = GlobalFile.Int2Color(GlobalFile.glbProject.MeldeVGFarbe[15]);
            btnHg13.BackColor = GlobalFile.Int2Color(GlobalFile.glbProject.MeldeHGFarbe[12]);
            btnHg14.BackColor = GlobalFile.Int2Color(GlobalFile.glbProject.MeldeHGFarbe[13]);
            btnHg15.BackColor = GlobalFile.Int2Color(GlobalFile.glbProject.MeldeHGFarbe[14]);
            btnHg16.BackColor = GlobalFile.Int2Color(GlobalFile.glbProject.MeldeHGFarbe[15]);
        }
        #endregion
    }
}
