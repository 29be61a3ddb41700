/*
 * Lets the user choose which project screens are offered to web clients, pick a start screen and a
 * language, edit the WebSocket and HTTP server settings, and launch a runtime with a browser for a
 * test. On Load, captions are translated, the language box is filled with 256 entries,
 * loadSettings fills the list and fields from GlobalFile.glbProject.webRemoteSettings, and the
 * window position is restored. OK writes everything back through storeSettings and closes. Closing
 * by any route saves the form state, offers to switch on HTML for the project when a screen is
 * checked, and refreshes the project tree. Screen entries begin with a four-digit, one-based
 * screen number, which the load and store code parse back with Substring(0, 4).
 */
using System;
using System.Diagnostics;
using System.Diagnostics.CodeAnalysis;
using System.IO;
using System.Threading;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;

namespace ValvoTra
{
    public partial class frmOption_HTML
    {
        /// <summary>
        /// The form-level handlers are attached here. The control handlers are attached by the
        /// property setters in the designer part when InitializeComponent assigns each control.
        /// </summary>
        public frmOption_HTML()
        {
            // FormClosing runs for OK, Cancel, Escape and the window's close box alike, so its
            // prompt and tree refresh also happen when edits were discarded.
            FormClosing += frmOption_HTML_FormClosing;
            HelpRequested += frmOption_HTML_HelpRequested;
            KeyUp += frmOption_HTML_KeyUp;
            Load += frmOption_HTML_Load;

            // Dieser Aufruf ist für den Designer erforderlich.
            InitializeComponent();
        }

        // Die maximale Anzahl für Bilder, welche an HTML-Clients verschickt werden kann
        private int Max_HTML_Pictures = 1000;

        /// <summary>
        /// Saves the window state, asks whether HTML should be switched on for the project when at
        /// least one screen is checked while useHTML is 0, and then refreshes the tree view.
        /// </summary>
        private void frmOption_HTML_FormClosing(object sender, System.Windows.Forms.FormClosingEventArgs e)
        {
            GlobalFile.SaveFormState(this);
            // Dem Anwender anbieten, HTML zu aktivieren...
            bool HTMLSelected = false;
            // The check reads the checkboxes as they are on screen, not the stored picture list.
            int pos = 0;
            // Untersuchen, ob ein oder mehr HTML-Seiten ausgewählt wurde
            for (pos = 0; pos <= lstPictures.Items.Count - 1; pos++)
            {
                // Stops at the first checked entry. With an empty list the loop does not run and
                // no prompt appears.
                if (lstPictures.GetItemChecked(pos))
                {
                    HTMLSelected = true;
                    break;
                }
            }

            // wenn mind. eine Seite per HTML ausgewählt wurde, aber auf der Seite Projekteinstellungen HTML noch nicht aktiviert,
            // Anwender fragen...
            if (HTMLSelected && GlobalFile.glbProject.useHTML == 0)
            {
                var res = Interaction.MsgBox(GlobalFile.Language.GetString("*HTML_not_activated") + "\r\n\r\n" + GlobalFile.Language.GetString("*HTML_activate_now"), MsgBoxStyle.YesNo | MsgBoxStyle.Information);
                if (res == MsgBoxResult.Yes)
                {
                    // Answering No leaves useHTML at 0. This handler does not call SetChangeFlag
                    // itself.
                    GlobalFile.glbProject.useHTML = 1;
                }
            }

            // TreeView aktualisieren
            if (GlobalFile.frm_ProjectTreeview0 is object)
            {
                // Skipped when no tree view form is referenced.
                GlobalFile.frm_ProjectTreeview0.VonAussenAktualisieren();
            }
        }

        // Help für dieses Fenster aufrufen
        private void frmOption_HTML_HelpRequested(object sender, System.Windows.Forms.HelpEventArgs hlpevent)
        {
            GlobalFile.CallHelp(this, 7350);
        }

        /// <summary>
        /// KeyPreview is set in the designer part, so this handler sees keys even while a child
        /// control has focus.
        /// </summary>
        private void frmOption_HTML_KeyUp(object sender, System.Windows.Forms.KeyEventArgs e)
        {
            if (e.KeyCode == System.Windows.Forms.Keys.Escape)
            {
                // Escape closes without storeSettings, so it behaves like Cancel.
                Close();
            }
        }

        /// <summary>
        /// The order matters: captions are translated before the language entries are built, and
        /// loadSettings runs before LoadFormState restores the window.
        /// </summary>
        private void frmOption_HTML_Load(object sender, EventArgs e)
        {
            // The designer captions are keys such as "*btnOK", and GetString turns each key into
            // display text.
            Text = GlobalFile.Language.GetString(Text);
            // Walks four levels of nested controls. Here the form holds group boxes whose children
            // are leaves, and any control deeper than four levels would keep its key text.
            foreach (System.Windows.Forms.Control ctrl in Controls)
            {
                ctrl.Text = GlobalFile.Language.GetString(ctrl.Text);
                foreach (System.Windows.Forms.Control ctrl2 in ctrl.Controls)
                {
                    ctrl2.Text = GlobalFile.Language.GetString(ctrl2.Text);
                    foreach (System.Windows.Forms.Control ctrl3 in ctrl2.Controls)
                    {
                        ctrl3.Text = GlobalFile.Language.GetString(ctrl3.Text);
                        foreach (System.Windows.Forms.Control ctrl4 in ctrl3.Controls)
                            ctrl4.Text = GlobalFile.Language.GetString(ctrl4.Text);
                    }
                }
            }

            // Sprachen in die Combobox übertragen
            int i = 1;
            // Builds 256 entries, "Language 1" to "Language 256". The entry at index i − 1 stands
            // for language number i.
            do
            {
                cmbLanguage.Items.Add(GlobalFile.Language.GetString("*Language") + " " + i.ToString());
                i = checked(i + 1);
            }
            while (i <= 256);

            // WebServer-Einstellungen laden
            loadSettings();

            // letzte Position des Fensters wiederherstellen
            GlobalFile.LoadFormState(this);
        }

        /// <summary>
        /// Marks the project as changed and sets glb_saveHTML before storing, then closes.
        /// FormClosing still runs after this.
        /// </summary>
        private void btnOK_Click(object sender, EventArgs e)
        {
            GlobalFile.SetChangeFlag(true);
            GlobalFile.glb_saveHTML = true;

            // Änderungen speichern
            storeSettings();

            // Form schließen
            Close();
        }

        private void btnCancel_Click(object sender, EventArgs e)
        {
            Close();
        }

        /// <summary>
        /// Fills the screen list, applies the stored checks, copies the server fields, then fills
        /// and preselects the start screen and language. Any exception is shown and logged, and the
        /// controls filled before it keep their values.
        /// </summary>
        private void loadSettings()
        {
            try
            {
                string bildText;

                // Ermitteln welche Bilder aktiv sind
                int currentIndex = 0;
                int count = 0;
                // Scans slots 0 to 9998 of the project's screen arrays.
                do
                {
                    // A slot qualifies only when its background picture is non-empty and its name
                    // is non-null and non-empty.
                    if (!string.IsNullOrEmpty(GlobalFile.glbProject.BildBackgroundPicture[currentIndex]) && GlobalFile.glbProject.BildNamen[currentIndex] is object && GlobalFile.glbProject.BildNamen[currentIndex].Length > 0)
                    {
                        // Bild entspricht mindestens den Kriterien
                        int bildNr = currentIndex;
                        // Only slots up to Max_HTML_Pictures are listed. For example, slot 4 named
                        // "Pump" becomes "0005 Pump".
                        if (bildNr <= Max_HTML_Pictures)
                        {
                            // Bildnummer und -name aufbereiten
                            bildText = Strings.Format(bildNr + 1, "0000") + " " + GlobalFile.glbProject.BildNamen[bildNr];
                            // Bild in der CheckedListbox ergänzen
                            lstPictures.Items.Add(bildText);
                        }
                    }

                    currentIndex = checked(currentIndex + 1);
                }
                while (currentIndex <= 9998);

                // Auswahl der Bilder anpassen
                int last = checked(lstPictures.Items.Count - 1);
                for (count = 0; count <= last; count++)
                {
                    // Reads the number back from the entry, so "0005 Pump" gives 5. The entry is
                    // checked only when that one-based number is in the stored pictures list. A
                    // null list leaves every entry unchecked.
                    int rn = Conversions.ToInteger(lstPictures.Items[count].ToString().Substring(0, 4)); // Bildnummer extrahieren
                    if (rn <= Max_HTML_Pictures && GlobalFile.glbProject.webRemoteSettings.pictures is object && GlobalFile.glbProject.webRemoteSettings.pictures.Contains(rn))
                    {
                        lstPictures.SetItemChecked(count, true);
                    }
                }

                // Server-Einstellungen übertragen
                txtWSPort.Text = GlobalFile.glbProject.webRemoteSettings.wsPort.ToString();
                // The designer defaults for these fields are overwritten by the stored settings.
                chkAllowInput.Checked = GlobalFile.glbProject.webRemoteSettings.allowInput;
                chkHTTPEnabled.Checked = GlobalFile.glbProject.webRemoteSettings.httpEnabled;
                chkHTTPSEnabled.Checked = GlobalFile.glbProject.webRemoteSettings.httpSEnabled;
                txtWSServer.Text = GlobalFile.glbProject.webRemoteSettings.wsServer;
                txtHTTPPort.Text = GlobalFile.glbProject.webRemoteSettings.httpPort.ToString();

                // Startbild
                getPictureList(); // Liste der möglichen Startbilder füllen
                // An unset start screen takes the project start screen (1-based, as the entries) for
                // the preselection only; the settings change on OK.
                int initialPicture = GlobalFile.glbProject.webRemoteSettings.initialPicture;
                if (initialPicture == 0)
                {
                    initialPicture = GlobalFile.glbProject.Startbild;
                }

                // Bild auswählen bzw. 1. Eintrag selektieren
                if (cmbStartBild.Items.Count > 0)
                {
                    // Formats the number with four digits, so 7 becomes "0007". FindString returns
                    // the first entry that starts with it, whether that entry is "0007" or "0007
                    // Name". With no match, the first entry is selected.
                    string seek = Strings.Format(initialPicture, "0000").ToString();
                    int fnd = cmbStartBild.FindString(seek);
                    if (fnd > -1)
                    {
                        cmbStartBild.SelectedIndex = fnd;
                    }
                    else
                    {
                        cmbStartBild.SelectedIndex = 0;
                    }
                }

                // Sprache übernehmen
                if (GlobalFile.glbProject.webRemoteSettings.language > 0 && GlobalFile.glbProject.webRemoteSettings.language < cmbLanguage.Items.Count)
                {
                    // The stored language is one-based, so 3 selects index 2. A value of 0 or
                    // less, or one not below the item count, selects index 0.
                    cmbLanguage.SelectedIndex = checked(GlobalFile.glbProject.webRemoteSettings.language - 1);
                }
                else
                {
                    cmbLanguage.SelectedIndex = 0;
                }
            }
            catch (Exception ex)
            {
                // Shows the full exception text and then logs it.
                Interaction.MsgBox(ex.ToString(), MsgBoxStyle.OkOnly);
                GlobalFile.WriteToErrorLog(ex.ToString());
            }
        }

        // getPictureList
        // =========================================================================================
        // - Erstellen der Liste aller verfügbaren Bilder
        private void getPictureList()
        {
            // Clearing first keeps repeated calls from adding duplicate entries.
            cmbStartBild.Items.Clear(); // Liste der möglichen Bilder löschen
            string bildText;
            int pos = 0;
            int count;
            // Covers slots 0 to Max_HTML_Pictures − 1, so with 1000 it covers slots 0 to 999.
            count = checked(Max_HTML_Pictures - 1);
            for (pos = 0; pos <= count; pos++)
            {
                // Unlike the screen list, a screen qualifies here when the project name and the
                // background picture are non-null. An empty background string passes, and a name
                // is not required.
                if (GlobalFile.glbProject.Projectname is object && GlobalFile.glbProject.BildBackgroundPicture[pos] is object)
                {
                    // A slot without a name is listed by its number only. For example, slot 9
                    // becomes "0010".
                    bildText = Strings.Format(pos + 1, "0000"); // Bildnummer entspricht dem Arraywert

                    if (GlobalFile.glbProject.BildNamen[pos].Length > 0)
                    {
                        // und folgemäßig der Anzeige der Listbox
                        bildText = Strings.Format(pos + 1, "0000") + " " + GlobalFile.glbProject.BildNamen[pos];
                    }

                    cmbStartBild.Items.Add(bildText);
                }
            }
        }

        // storeSettings
        // =========================================================================================
        // - Server-Einstellungen übernehmen
        private void storeSettings()
        {
            // Rebuilds the stored picture list from the current checks, then copies the server
            // fields, start screen and language. An exception is logged and a generic message is
            // shown, and values written before the failure stay changed.
            try
            {
                // Creating or clearing the list makes sure unchecked entries drop out, and a list
                // left null by the project is replaced.
                if (GlobalFile.glbProject.webRemoteSettings.pictures is null)
                {
                    GlobalFile.glbProject.webRemoteSettings.pictures = new System.Collections.Generic.List<int>();
                }
                else
                {
                    GlobalFile.glbProject.webRemoteSettings.pictures.Clear();
                }

                int pos = 0;
                int iCount = 0;
                iCount = lstPictures.Items.Count - 1;
                for (pos = 0; pos <= iCount; pos++)
                {
                    // The number is parsed for every entry but added only when the entry is
                    // checked. For example, a checked "0012 Tank" adds 12.
                    int nr = Conversions.ToInteger(lstPictures.Items[pos].ToString().Substring(0, 4));
                    if (lstPictures.GetItemChecked(pos))
                    {
                        GlobalFile.glbProject.webRemoteSettings.pictures.Add(nr);
                    }
                }

                GlobalFile.glbProject.webRemoteSettings.allowInput = chkAllowInput.Checked;
                GlobalFile.glbProject.webRemoteSettings.httpEnabled = chkHTTPEnabled.Checked;
                GlobalFile.glbProject.webRemoteSettings.httpSEnabled = chkHTTPSEnabled.Checked;
                GlobalFile.glbProject.webRemoteSettings.wsServer = txtWSServer.Text.Trim();
                int result = 0;
                // A port changes only when its text parses to a positive integer. Text such as
                // "abc", "0" or "-5" keeps the previous port.
                if (int.TryParse(txtWSPort.Text, out result))
                {
                    if (result > 0)
                    {
                        GlobalFile.glbProject.webRemoteSettings.wsPort = result;
                    }
                }

                if (int.TryParse(txtHTTPPort.Text, out result))
                {
                    if (result > 0)
                    {
                        GlobalFile.glbProject.webRemoteSettings.httpPort = result;
                    }
                }

                // Startbild
                if (cmbStartBild.SelectedItem is object && cmbStartBild.SelectedItem.ToString().Length >= 3)
                {
                    // Val reads the leading four digits, so "0012 Tank" stores 12.
                    GlobalFile.glbProject.webRemoteSettings.initialPicture = checked((int)Math.Round(Conversion.Val(cmbStartBild.SelectedItem.ToString().Substring(0, 4))));
                }
                else
                {
                    // With no selected entry, the project start screen plus one is stored.
                    GlobalFile.glbProject.webRemoteSettings.initialPicture = checked(GlobalFile.glbProject.Startbild + 1);
                }

                // Sprache
                if (cmbLanguage.SelectedIndex >= 0)
                {
                    // Stores the index plus one, so index 2 becomes language 3. This is the
                    // reverse of the − 1 in loadSettings.
                    GlobalFile.glbProject.webRemoteSettings.language = checked(cmbLanguage.SelectedIndex + 1);
                }
                else
                {
                    GlobalFile.glbProject.webRemoteSettings.language = 1;
                }

                // Liste in WebSocket-Einstellungen aufnehmen
                if (GlobalFile.frmPictureListe0 is object)
                {
                    // Calls AddProjekt2List on the picture list form when that form is referenced.
                    GlobalFile.frmPictureListe0.AddProjekt2List();
                }
            }
            catch (Exception ex)
            {
                GlobalFile.WriteToErrorLog(ex.ToString());
                Interaction.MsgBox(GlobalFile.Language.GetString("*ErrorSavingHTML"), MsgBoxStyle.OkOnly);
            }
        }

        /// <summary>
        /// Starts a test run. The user may first store and save the settings, then ini files are
        /// copied next to the application, a runtime executable is launched with the project path
        /// and name, and after a pause the local HTTP address is opened.
        /// </summary>
        private void Button1_Click(object sender, EventArgs e)
        {
            string fileName = string.Empty;
            string env = null;
            try
            {
                var res = Interaction.MsgBox(GlobalFile.Language.GetString("*SaveHTMLSettings"), MsgBoxStyle.YesNoCancel | MsgBoxStyle.Question);
                switch (res)
                {
                    // Cancel stops here. No skips storing and still launches.
                    case MsgBoxResult.Cancel:
                        {
                            return;
                        }

                    case MsgBoxResult.Yes:
                        {
                            // Server-Einstellungen übernehmen
                            storeSettings();
                            // Yes stores the form's values and then has GlobalFile save them.
                            GlobalFile.saveWebRemoteSettings(); // ggf. Einstellungen speichern – auch der *.ini der Kommunikationskanäle

                            break;
                        }
                }

                try
                {
                    // The machine-level value is read first and the user-level value only when the
                    // first is null. A failure is logged and env stays null, which the version
                    // switch treats as not set.
                    env = Environment.GetEnvironmentVariable("CALLARO_LOCK", EnvironmentVariableTarget.Machine);
                    if (env is null)
                        env = Environment.GetEnvironmentVariable("CALLARO_LOCK", EnvironmentVariableTarget.User);
                }
                catch (Exception ex)
                {
                    GlobalFile.WriteToErrorLog(ex.ToString());
                }

                Process pr;
                try
                {
                    pr = new Process();
                    // The working directory is the grandparent of the project path, as computed by
                    // getWorkingDirectory.
                    string wd = getWorkingDirectory();
                    if (File.Exists(Path.Combine(GlobalFile.glbProject.Path, "VisAMVOK.ini")))
                    {
                        // Overwrites any existing copy in AppPath.
                        File.Copy(Path.Combine(GlobalFile.glbProject.Path, "VisAMVOK.ini"), Path.Combine(GlobalFile.AppPath, "VisAMVOK.ini"), true);
                    }

                    // Ini-Dateien der Kommunikationskanäle ins Directory kopieren...
                    int ik = 0;
                    int ch;
                    do
                    {
                        // Visits channel slots 0 to 7 here, and slots 19 up to GetChannelCount() −
                        // 1 below when there are more than 18 channels. Slots 8 to 18 are not
                        // visited.
                        ch = GlobalFile.glbProject.Kanal[ik, 0];
                        // Only channel ids from 1 to ChannelNames.Length − 1 are used. Any other
                        // id skips the slot.
                        if (ch > 0 && ch < GlobalFile.ChannelNames.Length)
                        {
                            // A channel with a null or empty ini name is skipped, and a named ini
                            // is copied only when it exists in the project folder.
                            if (GlobalFile.ChannelNames[ch].IniFileName is object && string.Compare(GlobalFile.ChannelNames[ch].IniFileName, string.Empty) != 0)
                            {
                                if (File.Exists(Path.Combine(GlobalFile.glbProject.Path, GlobalFile.ChannelNames[ch].IniFileName)))
                                {
                                    File.Copy(Path.Combine(GlobalFile.glbProject.Path, GlobalFile.ChannelNames[ch].IniFileName), Path.Combine(GlobalFile.AppPath, GlobalFile.ChannelNames[ch].IniFileName), true);
                                }
                            }
                        }

                        ik = checked(ik + 1);
                    }
                    while (ik <= 7);
                    if (GlobalFile.GetChannelCount() > 18)
                    {
                        int count;
                        count = checked(GlobalFile.GetChannelCount() - 1);
                        for (ik = 19; ik <= count; ik++)
                        {
                            ch = GlobalFile.glbProject.Kanal[ik, 0];
                            if (ch > 0 && ch < GlobalFile.ChannelNames.Length)
                            {
                                if (GlobalFile.ChannelNames[ch].IniFileName is object && string.Compare(GlobalFile.ChannelNames[ch].IniFileName, string.Empty) != 0)
                                {
                                    if (File.Exists(Path.Combine(GlobalFile.glbProject.Path, GlobalFile.ChannelNames[ch].IniFileName)))
                                    {
                                        File.Copy(Path.Combine(GlobalFile.glbProject.Path, GlobalFile.ChannelNames[ch].IniFileName), Path.Combine(GlobalFile.AppPath, GlobalFile.ChannelNames[ch].IniFileName), true);
                                    }
                                }
                            }
                        }
                    }

                    string AppName = GlobalFile.AppPath;
                    // Makes sure the file name is appended after a path separator.
                    if (!AppName.EndsWith(@"\"))
                        AppName += @"\";
                    // The executable depends on the project's version setting. Any value not
                    // listed falls to the default.
                    switch (GlobalFile.glbProject.CALROZOVersion)
                    {
                        case CALROZOVersion.Pro:
                            {
                                // With CALLARO_LOCK set to "HardLock" (case ignored), checked for
                                // the machine first and then the user, the variant with a trailing
                                // D is started.
                                if (env is object && string.Compare(env, "HardLock", true) == 0)
                                    AppName += "VOKPROD.exe";
                                else
                                    AppName += "VOKPRO.exe";
                                break;
                            }

                        case CALROZOVersion.Light:
                            {
                                if (env is object && string.Compare(env, "HardLock", true) == 0)
                                    AppName += "VOKLIGHTD.exe";
                                else
                                    AppName += "VOKLIGHT.exe";
                                break;
                            }

                        case CALROZOVersion.Server:
                            {
                                AppName += "VOKSERVER.exe";
                                break;
                            }

                        case CALROZOVersion.Compact:
                            {
                                AppName += "CALROZOCompact.exe";
                                break;
                            }

                        default:
                            {
                                AppName += "VOKOFF.exe";
                                break;
                            }
                    }

                    if (!File.Exists(AppName))
                    {
                        // Shows only the file name and returns, so the browser is not opened.
                        Interaction.MsgBox(GlobalFile.Language.GetString("*FileNotFound") + " " + Path.GetFileName(AppName), MsgBoxStyle.Exclamation);
                        return;
                    }
                    else
                    {
                        var startInfo = pr.StartInfo;
                        string Parameter = string.Empty;
                        // Builds arguments of the form \path="<project path>" "<project name>".
                        // Both values are quoted, so spaces in them are kept.
                        Parameter = "\\path=\"" + GlobalFile.glbProject.Path + "\" " + "\"" + GlobalFile.glbProject.Projectname + "\"";
                        startInfo.FileName = AppName;
                        startInfo.Arguments = Parameter;
                        startInfo.WorkingDirectory = wd;
                        // UseShellExecute is true, so the process is started through the shell
                        // with the given working directory.
                        startInfo.UseShellExecute = true;
                        startInfo.RedirectStandardOutput = false;
                        startInfo = null;
                        pr.Start();
                    }
                }
                catch (Exception ex)
                {
                    // A failed launch is logged and shown, but the code still goes on to open the
                    // browser.
                    GlobalFile.WriteToErrorLog(ex.ToString());
                    Interaction.MsgBox(ex.ToString(), MsgBoxStyle.OkOnly);
                }

                fileName = "http://127.0.0.1";

                // HTTP-Port angehängt
                if (txtHTTPPort.Text is object && string.Compare(txtHTTPPort.Text, string.Empty) != 0)
                {
                    if (int.TryParse(txtHTTPPort.Text.Trim(), out int httpPort) && httpPort != 80)
                        fileName = fileName + ":" + Conversions.ToString(httpPort);
                }

                // Browser öffnen, in dem WebVisu ausgeführt wird...
                Thread.Sleep(5000);
                // The UI thread blocks for five seconds on the Sleep above before the address is
                // passed to the shell to open.
                Process.Start(fileName);
            }
            catch (Exception ex)
            {
                GlobalFile.WriteToErrorLog(ex.ToString());
                Interaction.MsgBox(ex.ToString(), MsgBoxStyle.OkOnly);
            }
            finally
            {
                env = null;
                fileName = null;
            }
        }

        // Solution path
        private string getWorkingDirectory()
        {
            {
                // Given a path such as C:\a\b\proj with no trailing separator, the project's
                // parent is C:\a\b and the returned directory is C:\a. When no grandparent exists,
                // the parent is returned, and for a root path an empty string is returned.
                var projDir = Directory.GetParent(GlobalFile.glbProject.Path);
                DirectoryInfo slnDir = null;
                if (projDir is object && projDir.Parent is object)
                    slnDir = projDir.Parent;
                if (slnDir is object)
                    return slnDir.FullName;
                if (projDir is object)
                    return projDir.FullName;
                return string.Empty;
            }
        }

        /// <summary>
        /// Checks every entry. Any exception is swallowed with no message.
        /// </summary>
        private void btnSelectAll_Click(object sender, EventArgs e)
        {
            int index = 0;
            try
            {
                if (lstPictures.Items is object)
                {
                    if (lstPictures.Items.Count > 0)
                    {
                        int end = checked(lstPictures.Items.Count - 1);
                        for (index = 0; index <= end; index++)
                            lstPictures.SetItemChecked(index, true);
                    }
                }
            }
            catch (Exception)
            {
            }
        }

        /// <summary>
        /// Flips each entry's check state. An empty list is skipped.
        /// </summary>
        private void btnInvertSelection_Click(object sender, EventArgs e)
        {
            if (lstPictures.Items is object)
            {
                if (lstPictures.Items.Count > 0)
                {
                    int index = 0;
                    int loopTo = lstPictures.Items.Count - 1;
                    for (index = 0; index <= loopTo; index++)
                        lstPictures.SetItemChecked(index, !lstPictures.GetItemChecked(index));
                }
            }
        }

        /// <summary>
        /// Enables or disables the HTTP label, port label and port box together with the checkbox.
        /// The event fires only on a change, so when the stored value matches the designer default,
        /// the controls keep their designer state.
        /// </summary>
        private void chkHTTPEnabled_CheckedChanged(object sender, EventArgs e)
        {
            lblHTTPServer.Enabled = chkHTTPEnabled.Checked;
            lblHTTPPort.Enabled = chkHTTPEnabled.Checked;
            txtHTTPPort.Enabled = chkHTTPEnabled.Checked;
        }
    }
}
