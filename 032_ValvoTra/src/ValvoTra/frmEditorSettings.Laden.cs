/*
 * Part of the editor settings dialog: it exposes designer controls through property wrappers, and
 * on load it localizes the form and fills its controls from the settings held in GlobalFile. The
 * Load handler runs in a fixed order: it translates control texts, rebuilds the reserved shortcut
 * list, enables or disables the grid tab, clears the password boxes, calls initShortCuts and
 * loadSettings, and finally restores the saved window state. Button wrappers move their click
 * handlers whenever the control is reassigned. Closing the dialog saves its window state, and
 * closing it while the global restart flag is set also closes the main window.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;

namespace ValvoTra
{
    public partial class frmEditorSettings : Form
    {

        /// <summary>
        /// Plain wrapper over the backing field: the getter returns the field and the setter stores
        /// the new control with no event wiring, as do the other wrappers that are not buttons.
        /// </summary>
        internal virtual RadioButton rdbGreek
        {
            [System.Diagnostics.DebuggerNonUserCode]
            get
            {
                return _rdbGreek;
            }
            // MethodImplOptions.Synchronized on an instance setter locks on the form object for
            // the whole call, so two assignments to any synchronized setter of the same form
            // cannot interleave.
            [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            [System.Diagnostics.DebuggerNonUserCode]
            set
            {
                _rdbGreek = value;
            }
        }

        internal virtual RadioButton rdbPolish
        {
            [System.Diagnostics.DebuggerNonUserCode]
            get
            {
                return _rdbPolish;
            }
            [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            [System.Diagnostics.DebuggerNonUserCode]
            set
            {
                _rdbPolish = value;
            }
        }

        internal virtual CheckBox chkVarWiz_DatenBereichManuell
        {
            [System.Diagnostics.DebuggerNonUserCode]
            get
            {
                return _chkVarWiz_DatenBereichManuell;
            }
            [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            [System.Diagnostics.DebuggerNonUserCode]
            set
            {
                _chkVarWiz_DatenBereichManuell = value;
            }
        }

        internal virtual TabPage tabTransmitProject
        {
            [System.Diagnostics.DebuggerNonUserCode]
            get
            {
                return _tabTransmitProject;
            }
            [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            [System.Diagnostics.DebuggerNonUserCode]
            set
            {
                _tabTransmitProject = value;
            }
        }

        internal virtual GroupBox grpRemoteDisplay
        {
            [System.Diagnostics.DebuggerNonUserCode]
            get
            {
                return _grpRemoteDisplay;
            }
            [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            [System.Diagnostics.DebuggerNonUserCode]
            set
            {
                _grpRemoteDisplay = value;
            }
        }

        /// <summary>
        /// Unlike the plain wrappers, this setter keeps the click handler attached to whichever
        /// button is currently stored.
        /// </summary>
        internal virtual Button btnRemoteDisplay
        {
            [System.Diagnostics.DebuggerNonUserCode]
            get
            {
                return _btnRemoteDisplay;
            }
            [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            [System.Diagnostics.DebuggerNonUserCode]
            set
            {
                // A fresh delegate is built on each call, but delegates to the same method on the
                // same instance compare equal, so the removal detaches the handler added by an
                // earlier assignment; without it, the replaced button would still raise
                // btnRemoteDisplay_Click.
                var handler = new EventHandler(btnRemoteDisplay_Click);
                if (_btnRemoteDisplay != null)
                {
                    _btnRemoteDisplay.Click -= handler;
                }

                // Assigning null detaches the old button and wires nothing, since both branches
                // check for null.
                _btnRemoteDisplay = value;
                if (_btnRemoteDisplay != null)
                {
                    _btnRemoteDisplay.Click += handler;
                }
            }
        }

        internal virtual TextBox txtRemoteDisplay
        {
            [System.Diagnostics.DebuggerNonUserCode]
            get
            {
                return _txtRemoteDisplay;
            }
            [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            [System.Diagnostics.DebuggerNonUserCode]
            set
            {
                _txtRemoteDisplay = value;
            }
        }

        internal virtual TabPage tabSymbolLibrary
        {
            [System.Diagnostics.DebuggerNonUserCode]
            get
            {
                return _tabSymbolLibrary;
            }
            [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            [System.Diagnostics.DebuggerNonUserCode]
            set
            {
                _tabSymbolLibrary = value;
            }
        }

        internal virtual GroupBox GroupBox1
        {
            [System.Diagnostics.DebuggerNonUserCode]
            get
            {
                return _GroupBox1;
            }
            [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            [System.Diagnostics.DebuggerNonUserCode]
            set
            {
                _GroupBox1 = value;
            }
        }

        internal virtual CheckBox chkEditSymbolsDefaultApp
        {
            [System.Diagnostics.DebuggerNonUserCode]
            get
            {
                return _chkEditSymbolsDefaultApp;
            }
            [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            [System.Diagnostics.DebuggerNonUserCode]
            set
            {
                _chkEditSymbolsDefaultApp = value;
            }
        }

        internal virtual CheckBox chkConfirmDeleteSymbols
        {
            [System.Diagnostics.DebuggerNonUserCode]
            get
            {
                return _chkConfirmDeleteSymbols;
            }
            [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            [System.Diagnostics.DebuggerNonUserCode]
            set
            {
                _chkConfirmDeleteSymbols = value;
            }
        }

        internal virtual CheckBox chkConfirmOverwriteSymbols
        {
            [System.Diagnostics.DebuggerNonUserCode]
            get
            {
                return _chkConfirmOverwriteSymbols;
            }
            [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            [System.Diagnostics.DebuggerNonUserCode]
            set
            {
                _chkConfirmOverwriteSymbols = value;
            }
        }

        internal virtual GroupBox grpStyleDirectory
        {
            [System.Diagnostics.DebuggerNonUserCode]
            get
            {
                return _grpStyleDirectory;
            }
            [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            [System.Diagnostics.DebuggerNonUserCode]
            set
            {
                _grpStyleDirectory = value;
            }
        }

        internal virtual Button btnStyleDirectory
        {
            [System.Diagnostics.DebuggerNonUserCode]
            get
            {
                return _btnStyleDirectory;
            }
            [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            [System.Diagnostics.DebuggerNonUserCode]
            set
            {
                // Same detach-then-attach pattern as the remote display button, here for
                // btnStyleDirectory_Click.
                var handler = new EventHandler(btnStyleDirectory_Click);
                if (_btnStyleDirectory != null)
                {
                    _btnStyleDirectory.Click -= handler;
                }

                _btnStyleDirectory = value;
                if (_btnStyleDirectory != null)
                {
                    _btnStyleDirectory.Click += handler;
                }
            }
        }

        internal virtual TextBox txtStyleDirectory
        {
            [System.Diagnostics.DebuggerNonUserCode]
            get
            {
                return _txtStyleDirectory;
            }
            [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            [System.Diagnostics.DebuggerNonUserCode]
            set
            {
                _txtStyleDirectory = value;
            }
        }

        internal virtual RadioButton rdbFrench
        {
            [System.Diagnostics.DebuggerNonUserCode]
            get
            {
                return _rdbFrench;
            }
            [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            [System.Diagnostics.DebuggerNonUserCode]
            set
            {
                _rdbFrench = value;
            }
        }

        internal virtual CheckBox chkVarWiz_RegisterPlaceholder
        {
            [System.Diagnostics.DebuggerNonUserCode]
            get
            {
                return _chkVarWiz_RegisterPlaceholder;
            }
            [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            [System.Diagnostics.DebuggerNonUserCode]
            set
            {
                _chkVarWiz_RegisterPlaceholder = value;
            }
        }

        internal virtual GroupBox GroupBox2
        {
            [System.Diagnostics.DebuggerNonUserCode]
            get
            {
                return _GroupBox2;
            }
            [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            [System.Diagnostics.DebuggerNonUserCode]
            set
            {
                _GroupBox2 = value;
            }
        }

        internal virtual Button btnSymbolDirectory
        {
            [System.Diagnostics.DebuggerNonUserCode]
            get
            {
                return _btnSymbolDirectory;
            }
            [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            [System.Diagnostics.DebuggerNonUserCode]
            set
            {
                // Same pattern again for btnSymbolDirectory_Click; removing the detach step would
                // leave a replaced button still wired.
                var handler = new EventHandler(btnSymbolDirectory_Click);
                if (_btnSymbolDirectory != null)
                {
                    _btnSymbolDirectory.Click -= handler;
                }

                _btnSymbolDirectory = value;
                if (_btnSymbolDirectory != null)
                {
                    _btnSymbolDirectory.Click += handler;
                }
            }
        }

        internal virtual TextBox txtSymbolDirectory
        {
            [System.Diagnostics.DebuggerNonUserCode]
            get
            {
                return _txtSymbolDirectory;
            }
            [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            [System.Diagnostics.DebuggerNonUserCode]
            set
            {
                _txtSymbolDirectory = value;
            }
        }
        #region Event Handlers

        private void frmEditorSettings_FormClosed(object sender, FormClosedEventArgs e)
        {
            // Both conditions are needed: without the restart flag the main window stays open, and
            // with no main form reference nothing is closed.
            if (GlobalFile.GlobalRestartFlag && GlobalFile.frmMain0 != null)
                GlobalFile.frmMain0.Close();
        }

        private void frmEditorSettings_FormClosing(object sender, FormClosingEventArgs e)
        {
            // Saves the window state under string.Empty, the same key LoadFormState reads at the
            // end of Load; both calls must use matching keys for the saved size and position to
            // come back.
            GlobalFile.SaveFormState(this, string.Empty);
        }

        private void frmEditorSettings_KeyUp(object sender, KeyEventArgs e)
        {
            // Only Escape reacts; every other key released here is ignored by this handler.
            if (e.KeyCode == Keys.Escape)
            {
                Close();
            }
        }

        private void frmEditorSettings_Load(object sender, EventArgs e)
        {
            // Each current Text is used as the lookup key for its translation. The loops go
            // exactly four levels below the form, so a control nested as container, container,
            // container, control is translated, but a control one level deeper keeps its designer
            // text.
            Text = GlobalFile.Language.GetString(Text);
            foreach (Control v in Controls)
            {
                v.Text = GlobalFile.Language.GetString(v.Text);
                foreach (Control w in v.Controls)
                {
                    w.Text = GlobalFile.Language.GetString(w.Text);
                    foreach (Control x in w.Controls)
                    {
                        x.Text = GlobalFile.Language.GetString(x.Text);
                        foreach (Control y in x.Controls)
                            y.Text = GlobalFile.Language.GetString(y.Text);
                    }
                }
            }

            // Cleared on every load, before loadSettings sets the grid radio buttons from the
            // stored spacing.
            m_Raster_Changed = false;
            // A new list is created on each load, so reopening the dialog does not add the nine
            // reserved shortcuts twice.
            m_InvalidShortCuts = new List<Shortcut>();
            {
                var withBlock = m_InvalidShortCuts;
                withBlock.Add(Shortcut.CtrlC);
                withBlock.Add(Shortcut.CtrlV);
                withBlock.Add(Shortcut.CtrlX);
                withBlock.Add(Shortcut.CtrlK);
                withBlock.Add(Shortcut.CtrlI);
                withBlock.Add(Shortcut.CtrlA);
                withBlock.Add(Shortcut.CtrlIns);
                withBlock.Add(Shortcut.ShiftIns);
                withBlock.Add(Shortcut.ShiftDel);
            }

            // The grid tab is disabled whenever HasInstance returns an object and enabled
            // otherwise, so the state is set freshly on every load.
            if (frmLanneTecPaint.HasInstance() != null)
            {
                tabRaster.Enabled = false;
            }
            else
            {
                tabRaster.Enabled = true;
            }

            // The three password boxes start empty on each load; none of them is filled from
            // stored settings.
            txtCurrentPass.Text = "";
            txtNewPass.Text = "";
            txtConfirmPass.Text = "";
            // Shortcut rows are built before loadSettings, and LoadFormState runs last, so the
            // restored window state is applied after all controls hold their values.
            initShortCuts();
            loadSettings();
            GlobalFile.LoadFormState(this, string.Empty);
        }

        #endregion Event Handlers


        /// <summary>
        /// Copies each global setting into its control. Where a stored value matches no case, the
        /// related radio buttons keep whatever state the designer gave them.
        /// </summary>
        private void loadSettings()
        {
            chkRaster.Checked = GlobalFile.RasterVisible;
            // Only spacings of 5, 10, 15, 20 and 25 select a button; for example, a stored 12
            // matches no case and no spacing radio button is checked here.
            switch (GlobalFile.RasterAbstand)
            {
                case 5:
                    {
                        rdb5.Checked = true;
                        break;
                    }

                case 10:
                    {
                        rdb10.Checked = true;
                        break;
                    }

                case 15:
                    {
                        rdb15.Checked = true;
                        break;
                    }

                case 20:
                    {
                        rdb20.Checked = true;
                        break;
                    }

                case 25:
                    {
                        rdb25.Checked = true;
                        break;
                    }
            }

            // Both branches set the box explicitly, so a cleared global value unchecks it even if
            // the designer checked it.
            if (GlobalFile.SnapToGrid)
            {
                chkSnapToGrid.Checked = true;
            }
            else
            {
                chkSnapToGrid.Checked = false;
            }

            // Five languages map to radio buttons; any other value of Sprache leaves the language
            // selection untouched.
            switch (GlobalFile.Language.Sprache)
            {
                case Lang.Deutsch:
                    {
                        rdbGerman.Checked = true;
                        break;
                    }

                case Lang.Englisch:
                    {
                        rdbEnglish.Checked = true;
                        break;
                    }

                case Lang.Polnisch:
                    {
                        rdbPolish.Checked = true;
                        break;
                    }

                case Lang.Griechisch:
                    {
                        rdbGreek.Checked = true;
                        break;
                    }

                case Lang.Französisch:
                    {
                        rdbFrench.Checked = true;
                        break;
                    }
            }

            setMarkerColor(GlobalFile.MarkerColor);
            // The marker size is converted to decimal for the NumericUpDown, whose Value setter
            // throws ArgumentOutOfRangeException if the number lies outside the control's Minimum
            // and Maximum.
            nudMarkerSize.Value = new decimal(GlobalFile.MarkerSize);
            // Any mode other than Simple, including modes added later, selects the standard
            // button.
            if (GlobalFile.MarkerMode == ValvoTra_MarkerMode.Simple)
            {
                rdbMarkerModeSimple.Checked = true;
            }
            else
            {
                rdbMarkerModeStandard.Checked = true;
            }

            // Gummiband
            if (GlobalFile.RubberBandMode == ValvoTra_RubberBandMode.ScreenColor)
            {
                // ScreenColor selects option A; every other rubber band mode falls through to
                // option B.
                rdbRubberBandA.Checked = true;
            }
            else
            {
                rdbRubberBandB.Checked = true;
            }

            chkIntelliVDFActive.Checked = GlobalFile.IntelliVDFActive;
            // Scope 0 selects the picture scope; any nonzero value, not just 1, selects the
            // project scope.
            if (GlobalFile.IntelliVDFScope == 0)
            {
                rdbIntelliScopePic.Checked = true;
            }
            else
            {
                rdbIntelliScopeProject.Checked = true;
            }

            // Four check boxes read positions 0 through 3 of the one IntelliVDFSensitivity value,
            // in the order noted beside each line.
            chkIntelliGroup.Checked = GlobalFile.IsBit16(GlobalFile.IntelliVDFSensitivity, 0); // Groupname
            chkIntelliPV.Checked = GlobalFile.IsBit16(GlobalFile.IntelliVDFSensitivity, 1); // PV Channel
            chkIntelliOffset.Checked = GlobalFile.IsBit16(GlobalFile.IntelliVDFSensitivity, 2); // Offset
            chkIntelliBitCount.Checked = GlobalFile.IsBit16(GlobalFile.IntelliVDFSensitivity, 3); // Bitcount
            chkToolTips.Checked = GlobalFile.ShowToolTips;

            // 0 (False) = kein Passwort, 1 (True) = Passwort
            if (GlobalFile.EditorPwdActive == 0)
            {
                chkEnablePass.Checked = false;
            }
            else
            {
                chkEnablePass.Checked = true;
            }

            // Symbol, directory and variable wizard settings are copied one to one into their
            // controls with no checks or conversion.
            chkEditSymbolsDefaultApp.Checked = GlobalFile.EditSymbolsDefaultApp;
            chkConfirmOverwriteSymbols.Checked = GlobalFile.ConfirmOverwriteSymbols;
            chkConfirmDeleteSymbols.Checked = GlobalFile.ConfirmDeleteSymbols;
            txtProjectDirectory.Text = GlobalFile.DefaultProjectDirectory;
            txtStyleDirectory.Text = GlobalFile.StyleDirectory;
            txtSymbolDirectory.Text = GlobalFile.SymbolDirectory;
            txtRemoteDisplay.Text = GlobalFile.RemoteDisplayExecutablePath;
            chkVarWiz_Active.Checked = GlobalFile.VarWiz_active;
            chkVarWiz_CreateNames.Checked = GlobalFile.VarWiz_CreateGlobalnames;
            chkVarWiz_Overwrite.Checked = GlobalFile.VarWiz_OverwriteGlobalnames;
            chkVarWiz_ExpertMode.Checked = GlobalFile.VarWiz_ExpertMode;
            chkVarWiz_DatenBereichManuell.Checked = GlobalFile.VarWiz_DataRangeManually;
            chkVarWiz_RegisterPlaceholder.Checked = GlobalFile.VarWiz_RegisterPlaceholder;

            // Proxy-Settings
            chkUseProxy.Checked = GlobalFile.UseProxy;
            // A stored proxy address wins; only when it is null or empty does the dialog fall back
            // to the system default proxy.
            if (GlobalFile.ProxyIP is null || string.CompareOrdinal(GlobalFile.ProxyIP, string.Empty) == 0)
            {
                // If the default proxy has no address, or its address text is empty, txtAddress
                // keeps its current text rather than being cleared.
                var proxy = System.Net.WebProxy.GetDefaultProxy();
                if (proxy is object && proxy.Address is object && string.CompareOrdinal(proxy.Address.ToString(), string.Empty) != 0)
                {
                    txtAddress.Text = proxy.Address.ToString();
                }
            }
            else
            {
                txtAddress.Text = GlobalFile.ProxyIP;
            }

            // Credentials and domain are shown exactly as stored, whichever branch filled the
            // address.
            txtUserName.Text = GlobalFile.ProxyUser;
            txtPassword.Text = GlobalFile.ProxyPwd;
            txtDomain.Text = GlobalFile.ProxyDomain;
            chkNoOnlineConnection.Checked = GlobalFile.NoOnlineConnection;
        }

        /// <summary>
        /// Builds an 11-row grid: each row header is a localized label, and column 0 shows the
        /// shortcut currently assigned to the matching menu item of the main window. Row indexes in
        /// both blocks must stay paired, and adding a row means raising RowCount.
        /// GlobalFile.frmMain0 is dereferenced without a null check, so the main window must exist
        /// before the dialog loads.
        /// </summary>
        private void initShortCuts()
        {
            var dgv = dgvShortCuts;
            dgv.RowCount = 11;
            dgv.Rows[0].HeaderCell.Value = GlobalFile.Language.GetString("*Project_Save");
            dgv.Rows[1].HeaderCell.Value = GlobalFile.Language.GetString("*Project_Print");
            dgv.Rows[2].HeaderCell.Value = GlobalFile.Language.GetString("*Project_Test");
            dgv.Rows[3].HeaderCell.Value = GlobalFile.Language.GetString("*Picture_Edit");
            dgv.Rows[4].HeaderCell.Value = GlobalFile.Language.GetString("*Picture_EditStdApp");
            dgv.Rows[5].HeaderCell.Value = GlobalFile.Language.GetString("*Communication_Channel");
            dgv.Rows[6].HeaderCell.Value = GlobalFile.Language.GetString("*Communication_VDF");
            dgv.Rows[7].HeaderCell.Value = GlobalFile.Language.GetString("*Appearance_FullScreen");
            // Rows 8 to 10 join two translated parts with a space, for example the zoom label
            // followed by the 2x label.
            dgv.Rows[8].HeaderCell.Value = GlobalFile.Language.GetString("*Appearance_Zoom") + " " + GlobalFile.Language.GetString("*Appearance_Zoom2x");
            dgv.Rows[9].HeaderCell.Value = GlobalFile.Language.GetString("*Appearance_Zoom") + " " + GlobalFile.Language.GetString("*Appearance_Zoom4x");
            dgv.Rows[10].HeaderCell.Value = GlobalFile.Language.GetString("*Field_Generell") + " " + GlobalFile.Language.GetString("*Field_Search");
            // ShortcutKeys.ToString() gives the Keys flag names, for example "S, Control" for
            // Ctrl+S, or "None" when no shortcut is set; GetShortCutFormatted turns that into
            // display text.
            dgv[0, 0].Value = GetShortCutFormatted(GlobalFile.frmMain0.ProjectSaveToolStripMenuItem.ShortcutKeys.ToString());
            dgv[0, 1].Value = GetShortCutFormatted(GlobalFile.frmMain0.ProjectPrintToolStripMenuItem.ShortcutKeys.ToString());
            dgv[0, 2].Value = GetShortCutFormatted(GlobalFile.frmMain0.ProjectTestToolStripMenuItem.ShortcutKeys.ToString());
            dgv[0, 3].Value = GetShortCutFormatted(GlobalFile.frmMain0.PictureEditToolStripMenuItem.ShortcutKeys.ToString());
            dgv[0, 4].Value = GetShortCutFormatted(GlobalFile.frmMain0.PictureEditStdAppToolStripMenuItem.ShortcutKeys.ToString());
            dgv[0, 5].Value = GetShortCutFormatted(GlobalFile.frmMain0.CommunicationChannelToolStripMenuItem.ShortcutKeys.ToString());
            dgv[0, 6].Value = GetShortCutFormatted(GlobalFile.frmMain0.CommunicationVDFToolStripMenuItem.ShortcutKeys.ToString());
            dgv[0, 7].Value = GetShortCutFormatted(GlobalFile.frmMain0.AppearanceFullScreenToolStripMenuItem.ShortcutKeys.ToString());
            dgv[0, 8].Value = GetShortCutFormatted(GlobalFile.frmMain0.AppearanceZoom2xToolStripMenuItem.ShortcutKeys.ToString());
            dgv[0, 9].Value = GetShortCutFormatted(GlobalFile.frmMain0.AppearanceZoom4xToolStripMenuItem.ShortcutKeys.ToString());
            dgv[0, 10].Value = GetShortCutFormatted(GlobalFile.frmMain0.FieldSearchToolStripMenuItem.ShortcutKeys.ToString());
        }

        /// <summary>
        /// Turns a Keys name list into "modifier + key" text. Only strings with exactly one comma
        /// are rewritten, and any other input is returned unchanged.
        /// </summary>
        private string GetShortCutFormatted(string s)
        {
            // Strings without a comma, such as "None" or "F5", skip all processing and are
            // returned as given.
            if (s.Contains(","))
            {
                // Conversions.ToChar(",") yields the comma character for Split; "S, Control"
                // becomes "S" and " Control", the second part keeping its leading space.
                string[] sc = s.Split(Conversions.ToChar(","));
                // Two modifiers give three parts, such as "S, Shift, Control", and fall through to
                // return the original string.
                if (sc.Length == 2)
                {
                    if (GlobalFile.Language.Sprache == Lang.Deutsch)
                    {
                        // Trimmed only for the comparison; for example, "S, Control" with German
                        // selected becomes "Strg + S".
                        string l = sc[1].Trim();
                        // "Shift" and "Control" are Keys enum names, not UI text, so these
                        // literals must stay in English to match ToString output.
                        if (string.CompareOrdinal(l, "Shift") == 0) // do not translate !!
                        {
                            sc[1] = "Umschalt";
                        }
                        else if (string.CompareOrdinal(l, "Control") == 0) // do not translate !!
                        {
                            sc[1] = "Strg";
                        }
                    }
                    else
                    {
                        // Outside German only Control is renamed: "S, Control" becomes "Ctrl + S",
                        // while an unmatched modifier is kept as split, including its leading
                        // space.
                        string l = sc[1].Trim();
                        if (string.CompareOrdinal(l, "Control") == 0) // do not translate !!
                        {
                            sc[1] = "Ctrl";
                        }
                    }

                    // Swaps the order so the modifier comes first, matching the usual "Ctrl + S"
                    // display.
                    return sc[1] + " + " + sc[0];
                }
                else
                {
                    return s;
                }
            }

            return s;
        }
    }
}
