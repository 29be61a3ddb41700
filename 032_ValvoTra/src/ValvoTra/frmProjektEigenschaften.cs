/*
 * Copies the state of the project properties dialog into the shared GlobalFile.glbProject object.
 * Check boxes become numeric flags, and some of these are combined into bit sums. Label and combo
 * texts are parsed into PV values with GlobalFile.MakePVFromString. A change in the language count
 * adds or trims per-language fonts on every field before the new count is stored, and the VDF
 * entries these PVs point at get default global and bit names. Finally, the form's change flags
 * decide which extra save routines run and which other open windows are told to update.
 */
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using System;
using System.Data;
using System.Diagnostics;
using System.Drawing;
using System.IO;
using System.Windows.Forms;
namespace ValvoTra
{
    public partial class frmProjektEigenschaften : System.Windows.Forms.Form
    {
        /// <summary>
        /// Writes everything in one pass and has no rollback. An exception part way through, for
        /// example OverflowException from Convert.ToByte, leaves the fields written before it
        /// already changed. The order of several blocks matters because later steps read values
        /// that earlier steps have just set, as noted below.
        /// </summary>
        private void saveSettings()
        {
            // The start picture number is read from the first four characters of the selected
            // entry. Conversion.Val parses leading digits and stops at the first other character,
            // so "0012 Main" gives "0012" and then 12. With no selection, or a text shorter than
            // four characters, picture 1 is used. Four characters without leading digits give 0.
            if (this.cmbStartBild.SelectedItem != null && this.cmbStartBild.SelectedItem.ToString().Length >= 4)
            {
                GlobalFile.glbProject.Startbild = (int)Math.Round(Conversion.Val((this.cmbStartBild.SelectedItem.ToString().Substring(0, 4))));
            }
            else
            {
                GlobalFile.glbProject.Startbild = 1;
            }

            // Convert.ToByte rounds the decimal to the nearest whole number and throws
            // OverflowException for anything outside 0 to 255, so the control's range has to stay
            // within a byte.
            GlobalFile.glbProject.idlePictureTime = Convert.ToByte(this.nudIdleTime.Value);
            // Uses the same four-character parsing as the start picture, with picture 1 as the
            // fallback. The rounded value is cast directly to byte.
            if (this.cmbIdlePicture.SelectedItem != null && this.cmbIdlePicture.SelectedItem.ToString().Length >= 4)
            {
                GlobalFile.glbProject.idlePictureNr = (byte)Math.Round(Conversion.Val((this.cmbIdlePicture.SelectedItem.ToString().Substring(0, 4))));
            }
            else
            {
                GlobalFile.glbProject.idlePictureNr = 1;
            }

            // The language PV is parsed from the combo box text. Its BitAnzahl is tested further
            // down before a default name is given to the VDF entry it points at.
            GlobalFile.glbProject.Sprache_PV = GlobalFile.MakePVFromString(this.cmdSprache.Text);
            // Folder texts are stored exactly as typed.
            GlobalFile.glbProject.TempOrd = this.txtTempOrdner.Text;
            // Each check box in this run maps to a 1 or 0 flag. Both branches assign, so an
            // unchecked box always clears a value that was set before.
            if (this.chkSprachUmschaltung.Checked)
            {
                GlobalFile.glbProject.SprachUmSchaltung = 1;
            }
            else
            {
                GlobalFile.glbProject.SprachUmSchaltung = 0;
            }

            if (this.chkPasswortVerwaltung.Checked)
            {
                GlobalFile.glbProject.PasswortVerwaltung = 1;
            }
            else
            {
                GlobalFile.glbProject.PasswortVerwaltung = 0;
            }

            if (this.chkRezeptur.Checked)
            {
                GlobalFile.glbProject.Rezept = 1;
            }
            else
            {
                GlobalFile.glbProject.Rezept = 0;
            }

            if (this.chkProtokollierung.Checked)
            {
                GlobalFile.glbProject.Proto = 1;
            }
            else
            {
                GlobalFile.glbProject.Proto = 0;
            }

            if (this.chkMeldeSystem.Checked)
            {
                GlobalFile.glbProject.Melde = 1;
            }
            else
            {
                GlobalFile.glbProject.Melde = 0;
            }

            if (this.chkHardCopy.Checked)
            {
                GlobalFile.glbProject.Hardcopy = 1;
            }
            else
            {
                GlobalFile.glbProject.Hardcopy = 0;
            }

            if (this.chkWinSperren.Checked)
            {
                GlobalFile.glbProject.WinMenüSperren = 1;
            }
            else
            {
                GlobalFile.glbProject.WinMenüSperren = 0;
            }

            if (this.chkMehrfachInstanzen.Checked)
            {
                GlobalFile.glbProject.MehrfachInstanzen = 1;
            }
            else
            {
                GlobalFile.glbProject.MehrfachInstanzen = 0;
            }

            if (this.chkScriptEngine.Checked)
            {
                GlobalFile.glbProject.Scripte = 1;
            }
            else
            {
                GlobalFile.glbProject.Scripte = 0;
            }

            if (this.chkSaveVDF.Checked)
            {
                GlobalFile.glbProject.VDFSichern = 1;
            }
            else
            {
                GlobalFile.glbProject.VDFSichern = 0;
            }

            if (this.chkSymbolsUnload.Checked)
            {
                GlobalFile.glbProject.SymboleEntladen = 1;
            }
            else
            {
                GlobalFile.glbProject.SymboleEntladen = 0;
            }

            // useInfoText is reset to 0 or 1 here before the next block may add 2. The two blocks
            // must stay in this order, or the addition would build up on every save.
            if (this.chkInfoTexte.Checked)
            {
                GlobalFile.glbProject.useInfoText = 1;
            }
            else
            {
                GlobalFile.glbProject.useInfoText = 0;
            }

            // The second check box adds 2 on top of the first, giving values 0 to 3. For example,
            // both boxes checked give 1 + 2 = 3, and only this box checked gives 2.
            if (this.chkInfoTextePlusGlobalNamen.Checked)
            {
                GlobalFile.glbProject.useInfoText += 2;
            }

            if (this.chkAdminTool.Checked)
            {
                GlobalFile.glbProject.useAdminTool = 1;
            }
            else
            {
                GlobalFile.glbProject.useAdminTool = 0;
            }

            if (this.chkInvalidOnlineValues.Checked)
            {
                GlobalFile.glbProject.markInvalidOnlineValues = 1;
            }
            else
            {
                GlobalFile.glbProject.markInvalidOnlineValues = 0;
            }

            if (this.chkLogoutUser.Checked)
            {
                GlobalFile.glbProject.logoutUser = 1;
            }
            else
            {
                GlobalFile.glbProject.logoutUser = 0;
            }

            if (this.chkFB.Checked)
            {
                GlobalFile.glbProject.FB = 1;
            }
            else
            {
                GlobalFile.glbProject.FB = 0;
            }

            if (this.chkSprachEingabe.Checked)
            {
                GlobalFile.glbProject.SpeechRecognition = 1;
            }
            else
            {
                GlobalFile.glbProject.SpeechRecognition = 0;
            }

            if (this.frmOption_chk_GSM_Receive.Checked)
            {
                GlobalFile.glbProject.GSM_Receive = 1;
            }
            else
            {
                GlobalFile.glbProject.GSM_Receive = 0;
            }

            // IdleBlocker
            if (!this.chkIdleBlocker.Checked)
            {
                // The test is inverted compared with the blocks above, but the mapping is the
                // same: checked gives 1, unchecked gives 0.
                GlobalFile.glbProject.Idle_Blocker = 0;
            }
            else
            {
                GlobalFile.glbProject.Idle_Blocker = 1;
            }

            // Inactive Menue
            if (!this.chkMenueInActive.Checked)
            {
                GlobalFile.glbProject.MenueInActive = 0;
            }
            else
            {
                GlobalFile.glbProject.MenueInActive = 1;
            }

            // The layer PV is parsed from the label, and then its BitAnzahl is forced by the check
            // box: 16 when checked, 0 otherwise. A zero BitAnzahl makes the layer naming block
            // further down skip, even if the label still names a variable.
            GlobalFile.glbProject.Layer_PV = GlobalFile.MakePVFromString(this.lblLayer.Text);
            if (this.chkLayer.Checked)
            {
                GlobalFile.glbProject.Layer_PV.BitAnzahl = 16;
            }
            else
            {
                GlobalFile.glbProject.Layer_PV.BitAnzahl = 0;
            }

            // These three options store 255 rather than 1 as their set state, and 0 as cleared.
            if (this.chkVDFRemanent.Checked)
            {
                GlobalFile.glbProject.VDF_Remanent = 255;
            }
            else
            {
                GlobalFile.glbProject.VDF_Remanent = 0;
            }

            if (this.chkEingabeRahmen.Checked)
            {
                GlobalFile.glbProject.EingaberahmenUnSichtbar = 255;
            }
            else
            {
                GlobalFile.glbProject.EingaberahmenUnSichtbar = 0;
            }

            if (this.chkHideMouse.Checked)
            {
                GlobalFile.glbProject.HideMouse = 255;
            }
            else
            {
                GlobalFile.glbProject.HideMouse = 0;
            }

            if (this.chkWindowMode.Checked)
            {
                GlobalFile.glbProject.WindowMode = 1;
            }
            else
            {
                GlobalFile.glbProject.WindowMode = 0;
            }

            // Convert.ToInt32 rounds a fractional control value to the nearest integer, with
            // halves going to the even neighbour.
            GlobalFile.glbProject.Systemtakt = Convert.ToInt32(this.nudCALROZOTakt.Value);
            GlobalFile.glbProject.Info_Bezeichnung = this.txtBez.Text;
            GlobalFile.glbProject.Info_Firma = this.txtFirma.Text;
            GlobalFile.glbProject.Info_Sitz = this.txtSitz.Text;
            GlobalFile.glbProject.Info_Name = this.txtName.Text;
            // Both time PVs are parsed here. They are named further down, where the chosen name
            // also depends on Zeit_VDF_REMOTE.
            GlobalFile.glbProject.TagMon = GlobalFile.MakePVFromString(this.lblTagMonat.Text);
            GlobalFile.glbProject.StdMin = GlobalFile.MakePVFromString(this.lblStundeMinute.Text);
            // If neither radio button is checked, Zeit_VDF_REMOTE keeps its previous value instead
            // of being reset.
            if (this.rdbRemoteToVDF.Checked)
            {
                GlobalFile.glbProject.Zeit_VDF_REMOTE = 1;
            }
            else if (this.rdbVDFToRemote.Checked)
            {
                GlobalFile.glbProject.Zeit_VDF_REMOTE = 0;
            }

            GlobalFile.glbProject.LOG_Kat = this.txtLogOrdner.Text;
            // Sys_LOG is first set to 0 or 1 and then extended by the storage choice below, so
            // this block has to run first.
            if (this.chkSystemLog.Checked)
            {
                GlobalFile.glbProject.Sys_LOG = 1;
            }
            else
            {
                GlobalFile.glbProject.Sys_LOG = 0;
            }

            if (this.chkBedienerLog.Checked)
            {
                GlobalFile.glbProject.Bedien_LOG = 1;
            }
            else
            {
                GlobalFile.glbProject.Bedien_LOG = 0;
            }

            // The storage choice is added as a bit value: the database connection button adds 4,
            // the MGD button adds 2, and neither adds nothing. For example, system log checked
            // with database connection gives 1 + 4 = 5, and system log unchecked with MGD gives 2.
            if (this.rdbLOGDBConnection.Checked)
            {
                GlobalFile.glbProject.Sys_LOG += 4;
            }
            else if (this.rdbLOGMGD.Checked)
            {
                GlobalFile.glbProject.Sys_LOG += 2;
            }

            // The connection name is taken from the combo box text, and an empty string is stored
            // when that text is null.
            if (this.cmbSysLogDB.Text != null)
            {
                GlobalFile.glbProject.LOG_DBConnection = this.cmbSysLogDB.Text;
            }
            else
            {
                GlobalFile.glbProject.LOG_DBConnection = string.Empty;
            }

            // KleineStatusleiste is rebuilt from 0 on every save as a bit set. Value 1 comes from
            // the small status bar check box, and value 2 is set when a status bar shortcut is
            // assigned. For example, both together give 3.
            GlobalFile.glbProject.KleineStatusleiste = 0;
            if (this.chkStatusLeiste.Checked)
            {
                GlobalFile.glbProject.KleineStatusleiste = (byte)(GlobalFile.glbProject.KleineStatusleiste | 1);
            }

            // A shortcut counts as assigned when the button text is neither empty nor the
            // localized "*None" text. CompareString with false compares binary, so case matters.
            if (Operators.CompareString(this.btnShortCut.Text, GlobalFile.Language.GetString("*None"), false) != 0 && Operators.CompareString(this.btnShortCut.Text, string.Empty, false) != 0)
            {
                GlobalFile.glbProject.KleineStatusleiste = (byte)(GlobalFile.glbProject.KleineStatusleiste | 2);
            }

            if (this.chkOhneStatusleiste.Checked)
            {
                GlobalFile.glbProject.OhneStatusleiste = 1;
            }
            else
            {
                GlobalFile.glbProject.OhneStatusleiste = 0;
            }

            // The button text is saved even when it is the "*None" text, so the stored string
            // alone does not show whether a shortcut is assigned; bit value 2 above does.
            GlobalFile.glbProject.Tastenkombination_StatusLeiste = this.btnShortCut.Text;
            // When the count grows, every multi-font field gets one font appended per new language
            // index, whether it sits at top level or directly inside a Container. The indices run
            // from the old LanguageCount up to the new count minus one, so raising 2 languages to
            // 4 appends fonts for indices 2 and 3. This relies on LanguageCount still holding the
            // old value, which is why it is updated only after this block.
            if (decimal.Compare(this.nudSprachen.Value, new decimal((int)GlobalFile.glbProject.LanguageCount)) > 0)
            {
                foreach (Feld pI in GlobalFile.glbProject.fieldProperties)
                {
                    if (pI is Container)
                    {
                        foreach (Feld pFeld in ((Container)pI).getData().FieldList)
                        {
                            if (pFeld.HasMultipleFonts())
                            {
                                // S1 copies the name, size and style of the language-0 font and is
                                // the fallback for rows without a font. Here one instance is made
                                // per field and the same object is passed for every added
                                // language. The top-level branch below builds a new one per
                                // language instead.
                                var S1 = new Font(pFeld.getSprache(0).Name, pFeld.getSprache(0).Size, pFeld.getSprache(0).Style);
                                int FS = GlobalFile.glbProject.LanguageCount;
                                int NS = Convert.ToInt32(decimal.Subtract(this.nudSprachen.Value, decimal.One));
                                // FS and NS are the first and last new indices. Grid rows beyond
                                // NS are not read here.
                                for (int pSC = FS; pSC <= NS; pSC++)
                                {
                                    // Column 0 of grid row pSC holds the font text for language
                                    // pSC, and GetFontWithSupportedFontStyle builds the font from
                                    // that text. When the grid has fewer rows, or the cell text is
                                    // empty, the language-0 copy is used instead.
                                    if (this.dgvFonts.RowCount > pSC)
                                    {
                                        if (Operators.CompareString(this.dgvFonts[0, pSC].Value.ToString(), string.Empty, false) != 0)
                                        {
                                            pFeld.addSprache(GlobalFile.GetFontWithSupportedFontStyle(this.dgvFonts[0, pSC].Value.ToString()));
                                        }
                                        else
                                        {
                                            pFeld.addSprache(S1);
                                        }
                                    }
                                    else
                                    {
                                        pFeld.addSprache(S1);
                                    }
                                }

                                S1 = null;
                            }
                        }
                    }
                    else if (pI.HasMultipleFonts())
                    {
                        int FS = GlobalFile.glbProject.LanguageCount;
                        int NS = Convert.ToInt32(decimal.Subtract(this.nudSprachen.Value, decimal.One));
                        for (int pSC = FS, loopTo1 = NS; pSC <= loopTo1; pSC++)
                        {
                            var S1 = new Font(pI.getSprache(0).Name, pI.getSprache(0).Size, pI.getSprache(0).Style);
                            if (this.dgvFonts.RowCount > pSC)
                            {
                                if (Operators.CompareString(this.dgvFonts[0, pSC].Value.ToString(), string.Empty, false) != 0)
                                {
                                    pI.addSprache(GlobalFile.GetFontWithSupportedFontStyle(this.dgvFonts[0, pSC].Value.ToString()));
                                }
                                else
                                {
                                    pI.addSprache(S1);
                                }
                            }
                            else
                            {
                                pI.addSprache(S1);
                            }

                            S1 = null;
                        }
                    }
                }
            }
            else if (decimal.Compare(this.nudSprachen.Value, new decimal((int)GlobalFile.glbProject.LanguageCount)) < 0)
            {
                foreach (Feld pI in GlobalFile.glbProject.fieldProperties)
                {
                    if (pI is Container)
                    {
                        foreach (Feld pFeld in ((Container)pI).getData().FieldList)
                        {
                            if (pFeld.HasMultipleFonts())
                            {
                                // TrimSprache is given the new count itself, not the last index
                                // that the grow pass uses as its upper bound.
                                pFeld.TrimSprache(Convert.ToInt32(this.nudSprachen.Value));
                            }
                        }
                    }
                    else if (pI.HasMultipleFonts())
                    {
                        pI.TrimSprache(Convert.ToInt32(this.nudSprachen.Value));
                    }
                }

                // Only when the new count is exactly 3 are files deleted: those matching FeldG*
                // and FeldH*, plus FieldFonts. They are removed first in the project folder and
                // then in its DotNet subfolder.
                if (decimal.Compare(this.nudSprachen.Value, new decimal(3)) == 0)
                {
                    // Any failure is written to the error log and swallowed, and saving continues
                    // after the catch. An example is a missing DotNet folder, which makes
                    // Directory.GetFiles throw DirectoryNotFoundException. Files deleted before
                    // the failure stay deleted, and the remaining deletions are skipped.
                    try
                    {
                        // remove all the spare fonts only there is the general definition for one
                        string[] @files = Directory.GetFiles(GlobalFile.glbProject.Path, "FeldG*");
                        if (@files is object)
                        {
                            foreach (string @file in @files)
                            {
                                // Skips any file that has disappeared since the listing was taken.
                                if (File.Exists(@file))
                                    File.Delete(@file);
                            }
                        }

                        @files = Directory.GetFiles(GlobalFile.glbProject.Path, "FeldH*");
                        if (@files is object)
                        {
                            foreach (string @file in @files)
                            {
                                if (File.Exists(@file))
                                    File.Delete(@file);
                            }
                        }

                        string sFileName;
                        sFileName = Path.Combine(GlobalFile.glbProject.Path, "FieldFonts");
                        if (File.Exists(sFileName))
                            File.Delete(sFileName);
                        sFileName = null;

                        @files = Directory.GetFiles(Path.Combine(GlobalFile.glbProject.Path, "DotNet"), "FeldG*");
                        if (@files is object)
                        {
                            foreach (string @file in @files)
                            {
                                if (File.Exists(@file))
                                    File.Delete(@file);
                            }
                        }

                        @files = Directory.GetFiles(Path.Combine(GlobalFile.glbProject.Path, "DotNet"), "FeldH*");
                        if (@files is object)
                        {
                            foreach (string @file in @files)
                            {
                                if (File.Exists(@file))
                                    File.Delete(@file);
                            }
                        }

                        sFileName = Path.Combine(GlobalFile.glbProject.Path, @"DotNet\FieldFonts");
                        if (File.Exists(sFileName))
                            File.Delete(sFileName);
                        sFileName = null;
                    }
                    catch (Exception e1)
                    {
                        // SetProjectError and ClearProjectError keep the Visual Basic Err object
                        // in step with the handled exception.
                        ProjectData.SetProjectError(e1);
                        var SE = e1;
                        GlobalFile.WriteToErrorLog(SE.ToString());
                        ProjectData.ClearProjectError();
                    }
                }
            }

            // The count is stored only now, after the grow or shrink pass has used the old value.
            // Convert.ToInt16 rounds the control value.
            GlobalFile.glbProject.LanguageCount = Convert.ToInt16(this.nudSprachen.Value);
            // The active language is the first grid row whose clmActive cell equals true. If no
            // row is marked, AktuelleSprache keeps its previous value. The column check avoids
            // indexing a column the grid does not have.
            if (this.dgvFonts.Columns["clmActive"] is object)
            {
                var loopTo2 = this.dgvFonts.RowCount - 1;
                for (int Count = 0; Count <= loopTo2; Count++)
                {
                    if (Operators.ConditionalCompareObjectEqual(this.dgvFonts["clmActive", Count].Value, true, false))
                    {
                        GlobalFile.glbProject.AktuelleSprache = Count;
                        break;
                    }
                }
            }

            // Each row's clmSchrift text is copied into RemoteZusatz at the same index, so the
            // array needs at least as many slots as the grid has rows.
            if (this.dgvFonts.Columns["clmSchrift"] is object)
            {
                var loopTo3 = this.dgvFonts.RowCount - 1;
                for (int Count = 0; Count <= loopTo3; Count++)
                {
                    GlobalFile.glbProject.RemoteZusatz[Count] = this.dgvFonts["clmSchrift", Count].Value.ToString();
                }
            }

            // These PVs are parsed from label texts. A zero BitAnzahl in any of them makes its
            // naming block below skip.
            GlobalFile.glbProject.BildNr_PV = GlobalFile.MakePVFromString(this.lblBildToVDF.Text);
            GlobalFile.glbProject.RemoteBildNr_PV = GlobalFile.MakePVFromString(this.lblRemoteBild.Text);
            GlobalFile.glbProject.FeldNR_PV = GlobalFile.MakePVFromString(this.lblFeldNrVDF.Text);
            GlobalFile.glbProject.SystemTimer_PV = GlobalFile.MakePVFromString(this.lblSysTimerVDF.Text);
            GlobalFile.glbProject.VDF_Auffrischen_PV = GlobalFile.MakePVFromString(this.lblVDFRefresh.Text);
            GlobalFile.glbProject.Systemereignisse_PV = GlobalFile.MakePVFromString(this.lblSysEvents.Text);

            // A default name is written into the VDF entry at [GR, PV] only when the entry has no
            // name yet or GlobalFile.VarWiz_OverwriteGlobalnames is set. Because | binds tighter
            // than ||, the test reads S1 is null || (S1.Length < 1 | overwrite), so a null name
            // short-circuits before Length is read.
            if (GlobalFile.glbProject.BildNr_PV.BitAnzahl > 0)
            {
                string S1 = GlobalFile.glbProject.VDF[GlobalFile.glbProject.BildNr_PV.GR, GlobalFile.glbProject.BildNr_PV.PV].GlobalName;
                if (S1 is null || S1.Length < 1 | GlobalFile.VarWiz_OverwriteGlobalnames)
                {
                    GlobalFile.glbProject.VDF[GlobalFile.glbProject.BildNr_PV.GR, GlobalFile.glbProject.BildNr_PV.PV].GlobalName = "PICTURE NUMBER";
                }
            }

            if (GlobalFile.glbProject.RemoteBildNr_PV.BitAnzahl > 0) // Remote-Bild
            {
                string S1 = GlobalFile.glbProject.VDF[GlobalFile.glbProject.RemoteBildNr_PV.GR, GlobalFile.glbProject.RemoteBildNr_PV.PV].GlobalName;
                if (S1 is null || S1.Length < 1 | GlobalFile.VarWiz_OverwriteGlobalnames)
                {
                    GlobalFile.glbProject.VDF[GlobalFile.glbProject.RemoteBildNr_PV.GR, GlobalFile.glbProject.RemoteBildNr_PV.PV].GlobalName = "REMOTE PICTURE NUMBER";
                }
            }

            if (GlobalFile.glbProject.FeldNR_PV.BitAnzahl > 0)
            {
                string S1 = GlobalFile.glbProject.VDF[GlobalFile.glbProject.FeldNR_PV.GR, GlobalFile.glbProject.FeldNR_PV.PV].GlobalName;
                if (S1 is null || S1.Length < 1 | GlobalFile.VarWiz_OverwriteGlobalnames)
                {
                    GlobalFile.glbProject.VDF[GlobalFile.glbProject.FeldNR_PV.GR, GlobalFile.glbProject.FeldNR_PV.PV].GlobalName = "FIELD NUMBER";
                }
            }

            if (GlobalFile.glbProject.SystemTimer_PV.BitAnzahl > 0)
            {
                string S1 = GlobalFile.glbProject.VDF[GlobalFile.glbProject.SystemTimer_PV.GR, GlobalFile.glbProject.SystemTimer_PV.PV].GlobalName;
                if (S1 is null || S1.Length < 1 | GlobalFile.VarWiz_OverwriteGlobalnames)
                {
                    GlobalFile.glbProject.VDF[GlobalFile.glbProject.SystemTimer_PV.GR, GlobalFile.glbProject.SystemTimer_PV.PV].GlobalName = "SYSTEMTIMER";
                }

                // All 16 bit names, indices 0 to 15, are visited. Indices 0 to 13 get fixed timer
                // labels, and 14 and 15 get an empty string. With the overwrite flag set, existing
                // names on every bit are replaced, including 14 and 15; without it, only empty
                // names are filled.
                int Cnt = 0;
                do
                {
                    S1 = GlobalFile.glbProject.VDF[GlobalFile.glbProject.SystemTimer_PV.GR, GlobalFile.glbProject.SystemTimer_PV.PV].BitNamen[Cnt];
                    if (S1 is null || S1.Length < 1 | GlobalFile.VarWiz_OverwriteGlobalnames)
                    {
                        switch (Cnt)
                        {
                            case 0:
                                {
                                    S1 = "1 Second Bit";
                                    break;
                                }

                            case 1:
                                {
                                    S1 = "5 Second Bit";
                                    break;
                                }

                            case 2:
                                {
                                    S1 = "10 Second Bit";
                                    break;
                                }

                            case 3:
                                {
                                    S1 = "30 Second Bit";
                                    break;
                                }

                            case 4:
                                {
                                    S1 = "1 Minute Bit";
                                    break;
                                }

                            case 5:
                                {
                                    S1 = "5 Minute Bit";
                                    break;
                                }

                            case 6:
                                {
                                    S1 = "10 Minute Bit";
                                    break;
                                }

                            case 7:
                                {
                                    S1 = "30 Minute Bit";
                                    break;
                                }

                            case 8:
                                {
                                    S1 = "60 Minute Bit";
                                    break;
                                }

                            case 9:
                                {
                                    S1 = "15 Minute Bit";
                                    break;
                                }

                            case 10:
                                {
                                    S1 = "Day Change Bit";
                                    break;
                                }

                            case 11:
                                {
                                    S1 = "Week Change Bit";
                                    break;
                                }

                            case 12:
                                {
                                    S1 = "Month Change Bit";
                                    break;
                                }

                            case 13:
                                {
                                    S1 = "Year Change Bit";
                                    break;
                                }

                            default:
                                {
                                    S1 = "";
                                    break;
                                }
                        }

                        GlobalFile.glbProject.VDF[GlobalFile.glbProject.SystemTimer_PV.GR, GlobalFile.glbProject.SystemTimer_PV.PV].BitNamen[Cnt] = S1;
                    }

                    Cnt += 1;
                }
                while (Cnt <= 15);
            }

            if (GlobalFile.glbProject.VDF_Auffrischen_PV.BitAnzahl > 0)
            {
                string S1 = GlobalFile.glbProject.VDF[GlobalFile.glbProject.VDF_Auffrischen_PV.GR, GlobalFile.glbProject.VDF_Auffrischen_PV.PV].GlobalName;
                if (S1 is null || S1.Length < 1 | GlobalFile.VarWiz_OverwriteGlobalnames)
                {
                    GlobalFile.glbProject.VDF[GlobalFile.glbProject.VDF_Auffrischen_PV.GR, GlobalFile.glbProject.VDF_Auffrischen_PV.PV].GlobalName = GlobalFile.Language.GetString("*Project_Properties_Steuerwort_VDFRefresh");
                }
            }

            if (GlobalFile.glbProject.Systemereignisse_PV.BitAnzahl > 0)
            {
                string S1 = GlobalFile.glbProject.VDF[GlobalFile.glbProject.Systemereignisse_PV.GR, GlobalFile.glbProject.Systemereignisse_PV.PV].GlobalName;
                if (S1 is null || S1.Length < 1 | GlobalFile.VarWiz_OverwriteGlobalnames)
                {
                    GlobalFile.glbProject.VDF[GlobalFile.glbProject.Systemereignisse_PV.GR, GlobalFile.glbProject.Systemereignisse_PV.PV].GlobalName = "SYSTEM EVENTS";
                }

                // Follows the same pattern over 16 bits: indices 0 to 7 get fixed event labels,
                // and 8 to 15 get an empty string, each only when empty or when overwriting.
                int Cnt = 0;
                do
                {
                    S1 = GlobalFile.glbProject.VDF[GlobalFile.glbProject.Systemereignisse_PV.GR, GlobalFile.glbProject.Systemereignisse_PV.PV].BitNamen[Cnt];
                    if (S1 is null || S1.Length < 1 | GlobalFile.VarWiz_OverwriteGlobalnames)
                    {
                        switch (Cnt)
                        {
                            case 0:
                                {
                                    S1 = "CALROZO START OK Bit";
                                    break;
                                }

                            case 1:
                                {
                                    S1 = "USER ENTRY Bit";
                                    break;
                                }

                            case 2:
                                {
                                    S1 = "PUSH BUTTON RELEASED Bit";
                                    break;
                                }

                            case 3:
                                {
                                    S1 = "RIGHT MOUSE BUTTON RELEASED Bit";
                                    break;
                                }

                            case 4:
                                {
                                    S1 = "LEFT MOUSE BUTTON RELEASED Bit";
                                    break;
                                }

                            case 5:
                                {
                                    S1 = "VKK ERROR Bit";
                                    break;
                                }

                            case 6:
                                {
                                    S1 = "CHANNEL PROCESSED Bit";
                                    break;
                                }

                            case 7:
                                {
                                    S1 = "RECIPE LOADED Bit";
                                    break;
                                }

                            default:
                                {
                                    S1 = "";
                                    break;
                                }
                        }

                        GlobalFile.glbProject.VDF[GlobalFile.glbProject.Systemereignisse_PV.GR, GlobalFile.glbProject.Systemereignisse_PV.PV].BitNamen[Cnt] = S1;
                    }

                    Cnt += 1;
                }
                while (Cnt <= 15);
            }

            if (GlobalFile.glbProject.Layer_PV.BitAnzahl > 0)
            {
                string S1 = GlobalFile.glbProject.VDF[GlobalFile.glbProject.Layer_PV.GR, GlobalFile.glbProject.Layer_PV.PV].GlobalName;
                if (S1 is null || S1.Length < 1 | GlobalFile.VarWiz_OverwriteGlobalnames)
                {
                    GlobalFile.glbProject.VDF[GlobalFile.glbProject.Layer_PV.GR, GlobalFile.glbProject.Layer_PV.PV].GlobalName = "LAYER PV";
                }

                // Layer bit names come from GlobalFile.Layers, one entry per bit for indices 0 to
                // 15, so Layers needs at least 16 entries when this block runs.
                int Cnt = 0;
                do
                {
                    S1 = GlobalFile.glbProject.VDF[GlobalFile.glbProject.Layer_PV.GR, GlobalFile.glbProject.Layer_PV.PV].BitNamen[Cnt];
                    if (S1 is null || S1.Length < 1 | GlobalFile.VarWiz_OverwriteGlobalnames)
                    {
                        GlobalFile.glbProject.VDF[GlobalFile.glbProject.Layer_PV.GR, GlobalFile.glbProject.Layer_PV.PV].BitNamen[Cnt] = GlobalFile.Layers[Cnt].LayerName;
                    }

                    Cnt += 1;
                }
                while (Cnt <= 15);
            }

            if (GlobalFile.glbProject.Sprache_PV.BitAnzahl > 0)
            {
                string S1 = GlobalFile.glbProject.VDF[GlobalFile.glbProject.Sprache_PV.GR, GlobalFile.glbProject.Sprache_PV.PV].GlobalName;
                if (S1 is null || S1.Length < 1 | GlobalFile.VarWiz_OverwriteGlobalnames)
                {
                    GlobalFile.glbProject.VDF[GlobalFile.glbProject.Sprache_PV.GR, GlobalFile.glbProject.Sprache_PV.PV].GlobalName = "LANGUAGE PV";
                }
            }

            if (GlobalFile.glbProject.TagMon.BitAnzahl > 0)
            {
                string S1 = GlobalFile.glbProject.VDF[GlobalFile.glbProject.TagMon.GR, GlobalFile.glbProject.TagMon.PV].GlobalName;
                if (S1 is null || S1.Length < 1 | GlobalFile.VarWiz_OverwriteGlobalnames)
                {
                    // The time names depend on Zeit_VDF_REMOTE as set or kept above: 1 selects the
                    // "VDF->Remote" text, and any other value selects "Remote->VDF".
                    if (GlobalFile.glbProject.Zeit_VDF_REMOTE == 1)
                    {
                        GlobalFile.glbProject.VDF[GlobalFile.glbProject.TagMon.GR, GlobalFile.glbProject.TagMon.PV].GlobalName = "VDF->Remote DAY MONTH";
                    }
                    else
                    {
                        GlobalFile.glbProject.VDF[GlobalFile.glbProject.TagMon.GR, GlobalFile.glbProject.TagMon.PV].GlobalName = "Remote->VDF DAY MONTH";
                    }
                }
            }

            if (GlobalFile.glbProject.StdMin.BitAnzahl > 0)
            {
                string S1 = GlobalFile.glbProject.VDF[GlobalFile.glbProject.StdMin.GR, GlobalFile.glbProject.StdMin.PV].GlobalName;
                if (S1 is null || S1.Length < 1 | GlobalFile.VarWiz_OverwriteGlobalnames)
                {
                    if (GlobalFile.glbProject.Zeit_VDF_REMOTE == 1)
                    {
                        GlobalFile.glbProject.VDF[GlobalFile.glbProject.StdMin.GR, GlobalFile.glbProject.StdMin.PV].GlobalName = "VDF->Remote Hour Minute";
                    }
                    else
                    {
                        GlobalFile.glbProject.VDF[GlobalFile.glbProject.StdMin.GR, GlobalFile.glbProject.StdMin.PV].GlobalName = "Remote->VDF Hour Minute";
                    }
                }
            }

            // The first checked radio button in this chain decides the version.
            if (this.rdbCALROZODotNetPro.Checked)
            {
                GlobalFile.glbProject.CALROZOVersion = CALROZO_Version.CALROZO_DotNetPro;
            }
            else if (this.rdbCALROZODotNetCompactPlus.Checked)
            {
                GlobalFile.glbProject.CALROZOVersion = CALROZO_Version.CALROZO_DotNetCompactPlus;
            }
            else if (this.rdbCALROZODotNetServer.Checked)
            {
                GlobalFile.glbProject.CALROZOVersion = CALROZO_Version.CALROZO_DotNet_Server;
            }
            else if (this.rdbCALROZODotNet_EMBEDDED_C.Checked)
            {
                GlobalFile.glbProject.CALROZOVersion = CALROZO_Version.CALROZO_DotNet_Embedded_C;
            }
            else if (this.rdbCALROZODotNetLight.Checked)
            {
                GlobalFile.glbProject.CALROZOVersion = CALROZO_Version.CALROZO_DotNet_Light;
            }
            else
            {
                // set default only to be sure
                GlobalFile.glbProject.CALROZOVersion = CALROZO_Version.CALROZO_DotNetPro;
            }

            // Index 8 of PassWort receives the system password text.
            GlobalFile.glbProject.PassWort[8] = this.txtSysPass.Text;

            // save project info only when there was some really change
            if (_resolutionChanged | _targetDeviceChanged | _calrozoVersionChanged | _fieldStyleChanged)
            {
                SaveProjectInfo();
            }

            // The resolution is saved only when both trimmed texts are non-empty and parse as
            // integers; otherwise defaultPictureSize keeps its old value. Widths of 1 to 16000 and
            // heights of 1 to 3000 are stored as "XxY", so "1920" and "1080" give "1920x1080".
            // Anything outside, such as 20000 by 1080, is replaced by the primary screen size.
            if (_resolutionChanged && this.txtResolutionX.Text != null && this.txtResolutionY.Text != null)
            {
                // save picture size
                string strX = this.txtResolutionX.Text.Trim();
                string strY = this.txtResolutionY.Text.Trim();
                if (!strX.Equals(string.Empty) && !strY.Equals(string.Empty))
                {
                    int iX;
                    int iY;
                    if (int.TryParse(strX, out iX) && int.TryParse(strY, out iY))
                    {
                        if (iX > 0 && iY > 0 && iX <= 16000 && iY <= 3000)
                        {
                            // The stored string joins the box texts as typed, not the trimmed
                            // copies used for the checks.
                            GlobalFile.glbProject.defaultPictureSize = this.txtResolutionX.Text + "x" + this.txtResolutionY.Text;
                            SaveDefaultPictureSize();
                        }
                        else
                        {
                            // use screen resolution when value is not valid
                            Debug.WriteLine("Preventing saving invalid resolution: " + iX + "x" + iY);
                            GlobalFile.glbProject.defaultPictureSize = Screen.PrimaryScreen.Bounds.Width.ToString() + "x" + Screen.PrimaryScreen.Bounds.Height.ToString();
                            SaveDefaultPictureSize();
                        }
                    }
                }
            }

            // saveVisAMVOKINI runs only when _calrozoSettingsChanged is set.
            if (_calrozoSettingsChanged)
            {
                // CALROZO only settings
                saveVisAMVOKINI();
            }

            // After the style name is stored, GlobalFile.loadFieldDefaults is called so the field
            // defaults follow the new style. With no selection, neither step happens.
            if (_fieldStyleChanged)
            {
                // save back previous selected style
                if (this.cmbStyle.SelectedItem != null)
                {
                    GlobalFile.glbProject.fieldStyle = this.cmbStyle.SelectedItem.ToString();
                    GlobalFile.loadFieldDefaults();
                }
            }

            // save messaging settings
            saveMessagingSettings();
            // The cache is cleared before the main form and the toolbox switch mode. The toolbox
            // is updated only if it exists, and it is given the version stored above.
            if (_calrozoVersionChanged)
            {
                // remove symbols from cache, cause their content depends on calrozo version
                GlobalFile.ClearSymbolFromCache();

                // update UI
                GlobalFile.frmMain0.setCALROZOMode();
                if (GlobalFile.frmToolbox0 != null)
                {
                    GlobalFile.frmToolbox0.setCALROZOMode(GlobalFile.glbProject.CALROZOVersion);
                }
            }

            // The project tree view, when it exists, is updated last so it reflects every value
            // written above.
            if (GlobalFile.frm_ProjectTreeview0 != null)
            {
                GlobalFile.frm_ProjectTreeview0.VonAussenAktualisieren();
            }
        }
    }
}
