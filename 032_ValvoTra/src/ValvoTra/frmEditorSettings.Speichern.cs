/*
 * Applies and saves the editor settings dialog. storeSettings copies each control's state into
 * shared GlobalFile fields and pushes grid, marker and tooltip changes to the open FrmBild
 * documents and the toolbox straight away. It then rebuilds the EditorSettings element of
 * VSettings.xml in GlobalFile.SysPath from those fields. GridStateChanged and GridSizeChanged
 * compare the dialog against the old GlobalFile values, so they must run before those values are
 * overwritten. setToolTips is a narrower path that writes only the ToolTips element of the same
 * file. txtNewPass_TextChanged rates a new password as it is typed, and updatePwd repeats the
 * password check from storeSettings without its extra guards.
 */
using System;
using System.Data;
using System.Drawing;
using System.IO;
using System.Security.Cryptography;
using System.Text;
using System.Xml;

namespace ValvoTra {
    public partial class frmEditorSettings : System.Windows.Forms.Form {
        /// <summary>
        /// Called by btnOK_Click. GlobalFile is updated first, then the file is written, so the
        /// in-memory settings stay applied even if saving fails. Dialog fields such as
        /// chkEnablePass can change along the way, and the file then records the changed values.
        /// </summary>
        private void storeSettings() {
            // The non-short-circuit | calls both helpers every time. Both must run here, before
            // RasterVisible and RasterAbstand are overwritten below, or they would only compare
            // the dialog with itself. m_Raster_Changed is only ever set to true here, never
            // cleared.
            if (GridStateChanged() | GridSizeChanged()) {
                this.m_Raster_Changed = true;
            }

            // The grid spacing is set only when one of the five radio buttons is checked. If none
            // is checked, RasterAbstand keeps its previous value.
            GlobalFile.RasterVisible = this.chkRaster.Checked;
            if (this.rdb5.Checked) {
                GlobalFile.RasterAbstand = 5;
            } else if (this.rdb10.Checked) {
                GlobalFile.RasterAbstand = 10;
            } else if (this.rdb15.Checked) {
                GlobalFile.RasterAbstand = 15;
            } else if (this.rdb20.Checked) {
                GlobalFile.RasterAbstand = 20;
            } else if (this.rdb25.Checked) {
                GlobalFile.RasterAbstand = 25;
            }

            // Grid visibility is pushed to each open picture only when the visibility or the
            // spacing differs from the previous settings. Marker settings below are pushed
            // unconditionally.
            if (this.m_Raster_Changed) {
                // Each docked content is type-checked, so other docked windows such as the toolbox
                // are skipped.
                foreach (WeifenLuo.WinFormsUI.Docking.IDockContent childForm in GlobalFile.frmMain0.dockPanel.Contents) {
                    if (childForm is FrmBild)
                        ((FrmBild)childForm).setRaster(this.chkRaster.Checked);
                }
            }

            GlobalFile.SnapToGrid = this.chkSnapToGrid.Checked;

            // The marker colour is read from the BackColor of the ObjectMarker_Left_Bottom swatch
            // control rather than from a separate colour field.
            GlobalFile.MarkerColor = this.ObjectMarker_Left_Bottom.BackColor;
            foreach (WeifenLuo.WinFormsUI.Docking.IDockContent childForm in GlobalFile.frmMain0.dockPanel.Contents) {
                if ((object)childForm is FrmBild)
                    ((FrmBild)childForm).Marker_Color(GlobalFile.MarkerColor);
            }

            // The NumericUpDown value is a decimal, and Convert.ToInt32 rounds it to the stored
            // integer size.
            GlobalFile.MarkerSize = System.Convert.ToInt32(this.nudMarkerSize.Value);
            foreach (WeifenLuo.WinFormsUI.Docking.IDockContent childForm in GlobalFile.frmMain0.dockPanel.Contents) {
                if (childForm is FrmBild) {
                    ((FrmBild)childForm).Marker_SetSize(GlobalFile.MarkerSize);
                    // After a resize, the marker is moved back around the picture's current field.
                    // Pictures with no selected field only get the new size.
                    if (((FrmBild)childForm).currentField != null) {
                        ((FrmBild)childForm).Marker_Positionieren(((FrmBild)childForm).currentField);
                    }
                }
            }

            // As with the grid spacing, MarkerMode and RubberBandMode keep their old values if
            // neither of their radio buttons is checked.
            if (this.rdbMarkerModeSimple.Checked) {
                GlobalFile.MarkerMode = 0;
            } else if (this.rdbMarkerModeStandard.Checked) {
                GlobalFile.MarkerMode = 1;
            }

            if (this.rdbRubberBandA.Checked) {
                GlobalFile.RubberBandMode = 0;
            } else if (this.rdbRubberBandB.Checked) {
                GlobalFile.RubberBandMode = 1;
            }

            GlobalFile.IntelliVDFActive = this.chkIntelliVDFActive.Checked;

            if (this.rdbIntelliScopePic.Checked) {
                GlobalFile.IntelliVDFScope = 0;
            } else if (this.rdbIntelliScopeProject.Checked) {
                GlobalFile.IntelliVDFScope = 1;
            }

            // The sensitivity is rebuilt from zero as a bit mask: group 1, PV 2, offset 4, bit
            // count 8. With group and offset checked it becomes 1 + 4 = 5. The maximum is 15, so
            // the checked byte casts cannot overflow.
            GlobalFile.IntelliVDFSensitivity = 0;
            if (this.chkIntelliGroup.Checked) {
                GlobalFile.IntelliVDFSensitivity = checked((byte)(GlobalFile.IntelliVDFSensitivity + 1));
            }
            if (this.chkIntelliPV.Checked) {
                GlobalFile.IntelliVDFSensitivity = checked((byte)(GlobalFile.IntelliVDFSensitivity + 2));
            }
            if (this.chkIntelliOffset.Checked) {
                GlobalFile.IntelliVDFSensitivity = checked((byte)(GlobalFile.IntelliVDFSensitivity + 4));
            }
            if (this.chkIntelliBitCount.Checked) {
                GlobalFile.IntelliVDFSensitivity = checked((byte)(GlobalFile.IntelliVDFSensitivity + 8));
            }

            // Änderung direkt umsetzen
            GlobalFile.frmMain0.Appearance_ToolTipsToolStripMenuItem.Checked = this.chkToolTips.Checked;
            // The tooltip choice takes effect at once: the main menu check mark, the shared flag
            // and, only if a toolbox window exists, its item tooltips.
            GlobalFile.ShowToolTips = this.chkToolTips.Checked;
            if (GlobalFile.frmToolbox0 != null)
                GlobalFile.frmToolbox0.Toolbox1.showItemToolTips = this.chkToolTips.Checked;

            // A new password is considered only when something was typed. It needs an exact match
            // with the confirmation and a current password that verifies against the stored hash.
            // Only the hash of the new password is kept.
            if (this.txtNewPass.Text != "") {
                if (this.txtNewPass.Text == this.txtConfirmPass.Text) {
                    if (GlobalFile.verifyMd5Hash(this.txtCurrentPass.Text, GlobalFile.EditorPwdHash)) {
                        GlobalFile.EditorPwdHash = GlobalFile.getMd5Hash(this.txtNewPass.Text);
                    } else {
                        Microsoft.VisualBasic.Interaction.MsgBox(GlobalFile.Language.GetString("*PasswordWrong"), Microsoft.VisualBasic.MsgBoxStyle.OkOnly, null);
                        // On a failed change, password protection is switched off in the dialog.
                        // That unchecked state is what the PwdActive element records further down.
                        this.chkEnablePass.Checked = false;
                    }
                } else {
                    Microsoft.VisualBasic.Interaction.MsgBox(GlobalFile.Language.GetString("*PasswordsDiff"), Microsoft.VisualBasic.MsgBoxStyle.OkOnly, null);
                    this.chkEnablePass.Checked = false;
                }
            } else if (GlobalFile.EditorPwdHash.ToString().Trim().Length == 0) {
                this.chkEnablePass.Checked = false;
            }

            GlobalFile.EditSymbolsDefaultApp = this.chkEditSymbolsDefaultApp.Checked;
            GlobalFile.ConfirmOverwriteSymbols = this.chkConfirmOverwriteSymbols.Checked;
            GlobalFile.ConfirmDeleteSymbols = this.chkConfirmDeleteSymbols.Checked;

            // Directory and path texts are stored as typed; nothing here checks that they exist.
            GlobalFile.DefaultProjectDirectory = this.txtProjectDirectory.Text;
            GlobalFile.StyleDirectory = this.txtStyleDirectory.Text;
            GlobalFile.SymbolDirectory = this.txtSymbolDirectory.Text;
            GlobalFile.RemoteDisplayExecutablePath = this.txtRemoteDisplay.Text;

            // This runs before the XML is built. The ShortCuts block below reads the keys back
            // from the main form's menu items, not from this dialog.
            this.updateShortCuts();

            GlobalFile.VarWiz_active = this.chkVarWiz_Active.Checked;
            GlobalFile.VarWiz_CreateGlobalnames = this.chkVarWiz_CreateNames.Checked;
            GlobalFile.VarWiz_OverwriteGlobalnames = this.chkVarWiz_Overwrite.Checked;
            GlobalFile.VarWiz_ExpertMode = this.chkVarWiz_ExpertMode.Checked;
            GlobalFile.VarWiz_DataRangeManually = this.chkVarWiz_DatenBereichManuell.Checked;
            GlobalFile.VarWiz_RegisterPlaceholder = this.chkVarWiz_RegisterPlaceholder.Checked;

            // The proxy fields are copied verbatim, including the proxy password, which is later
            // written to the file as given.
            GlobalFile.UseProxy = this.chkUseProxy.Checked;
            GlobalFile.ProxyIP = this.txtAddress.Text;
            GlobalFile.ProxyUser = this.txtUserName.Text;
            GlobalFile.ProxyPwd = this.txtPassword.Text;
            GlobalFile.ProxyDomain = this.txtDomain.Text;
            GlobalFile.NoOnlineConnection = this.chkNoOnlineConnection.Checked;

            // The first checked language button wins, in the order German, English, Polish, Greek,
            // French. If none is checked, the fallback is Deutsch.
            Lang curLang = default(Lang);
            bool switchValueVar0 = true; // control variable for the following compiler generated switch
            if (switchValueVar0 == this.rdbGerman.Checked) {
                curLang = Lang.Deutsch; // remember current language
            } else if (switchValueVar0 == this.rdbEnglish.Checked) {
                curLang = Lang.Englisch; // remember current language
            } else if (switchValueVar0 == this.rdbPolish.Checked) {
                curLang = Lang.Polnisch; // remember current language
            } else if (switchValueVar0 == this.rdbGreek.Checked) {
                curLang = Lang.Griechisch; // remember current language
            } else if (switchValueVar0 == this.rdbFrench.Checked) {
                curLang = Lang.Französisch; // remember current language
            } else {
                curLang = Lang.Deutsch; // remember current language
            }

            // restart editor so changes can take effect
            if (curLang != GlobalFile.Language.Sprache) {
                // The new language is not applied here. The user is only asked to restart, and Yes
                // sets GlobalRestartFlag for code elsewhere to act on. No leaves the current
                // language running.
                Microsoft.VisualBasic.MsgBoxResult getRestart = Microsoft.VisualBasic.Interaction.MsgBox(GlobalFile.Language.GetString("*EditorLanguageChanged"), Microsoft.VisualBasic.MsgBoxStyle.YesNo | Microsoft.VisualBasic.MsgBoxStyle.Question, null);
                if (getRestart == Microsoft.VisualBasic.MsgBoxResult.Yes) {
                    GlobalFile.GlobalRestartFlag = true;
                }
            }

            // ...und jetzt auch wegspeichern
            string curPath = System.IO.Path.Combine(GlobalFile.SysPath, "VSettings.xml");
            // Only UnauthorizedAccessException and other exceptions raised while loading, building
            // or saving the XML land in the handlers below. In that case nothing is written to
            // disk.
            try {
                XmlDocument curXMLDoc = new XmlDocument();

                XmlNode tmpXMLNodeRoot = null;
                XmlNode tmpXMLNode = null;
                // Other children of the ValvoTra_Settings root are left untouched. Only the
                // EditorSettings element is replaced. If the file exists but has no such root,
                // tmpXMLNode stays null and the first AppendChild below throws into the general
                // handler.
                if (System.IO.File.Exists(curPath)) {
                    curXMLDoc.Load(curPath);
                    tmpXMLNodeRoot = curXMLDoc["ValvoTra_Settings"];
                    if (tmpXMLNodeRoot != null) {
                        tmpXMLNode = tmpXMLNodeRoot["EditorSettings"];
                        if (tmpXMLNode == null) {
                            tmpXMLNode = tmpXMLNodeRoot.AppendChild(curXMLDoc.CreateElement("EditorSettings"));
                        } else {
                            // RemoveAll clears the old children and attributes, so every element
                            // below is written fresh. Any entry no longer written here disappears
                            // from the file.
                            tmpXMLNode.RemoveAll();
                        }
                    }
                } else {
                    tmpXMLNodeRoot = curXMLDoc.AppendChild(curXMLDoc.CreateElement("ValvoTra_Settings"));
                    tmpXMLNode = tmpXMLNodeRoot.AppendChild(curXMLDoc.CreateElement("EditorSettings"));
                }

                XmlNode tmpXMLSubNode = null;
                tmpXMLSubNode = tmpXMLNode.AppendChild(curXMLDoc.CreateElement("RasterAktiv"));
                // True is written as -1 and false as 0 here and for SnapToGrid and ToolTips. The
                // byte-cast entries further down write 255 instead of -1.
                tmpXMLSubNode.InnerText = this.chkRaster.Checked ? (-1).ToString() : 0.ToString();

                tmpXMLSubNode = tmpXMLNode.AppendChild(curXMLDoc.CreateElement("RasterAbstand"));
                tmpXMLSubNode.InnerText = GlobalFile.RasterAbstand.ToString();

                tmpXMLSubNode = tmpXMLNode.AppendChild(curXMLDoc.CreateElement("SnapToGrid"));
                tmpXMLSubNode.InnerText = (GlobalFile.SnapToGrid ? -1 : 0).ToString();

                // Language codes: German 0, English 1, Polish 2, Greek 3, French 4. If no language
                // button is checked, the element is left empty.
                tmpXMLSubNode = tmpXMLNode.AppendChild(curXMLDoc.CreateElement("Sprache"));
                if (this.rdbGerman.Checked) {
                    tmpXMLSubNode.InnerText = "0";
                } else if (this.rdbEnglish.Checked) {
                    tmpXMLSubNode.InnerText = "1";
                } else if (this.rdbPolish.Checked) {
                    tmpXMLSubNode.InnerText = "2";
                } else if (this.rdbFrench.Checked) {
                    tmpXMLSubNode.InnerText = "4";
                } else if (this.rdbGreek.Checked) {
                    tmpXMLSubNode.InnerText = "3";
                }

                // EditorPwd holds the stored hash, not the password itself. It is encrypted with
                // cCrypt under GlobalFile.pw_GLB, prefixed with a fixed marker and padded with
                // spaces to 108 characters.
                tmpXMLSubNode = tmpXMLNode.AppendChild(curXMLDoc.CreateElement("EditorPwd"));
                string editorPwdString = GlobalFile.EditorPwdHash.ToString();
                if (editorPwdString.Trim().Length > 0) {
                    cCrypt myCrypt = new cCrypt();
                    myCrypt.Encrypt(editorPwdString, GlobalFile.pw_GLB);
                    editorPwdString = myCrypt.EncryptedString;
                    editorPwdString = "®CALLARO" + editorPwdString; // Kenner für eine H3-Passwort-Chiffrierung
                    editorPwdString = editorPwdString.PadRight(108);
                    tmpXMLSubNode.InnerText = editorPwdString;

                    tmpXMLSubNode = tmpXMLNode.AppendChild(curXMLDoc.CreateElement("PwdActive"));
                    // PwdActive reflects chkEnablePass after the password block above, which may
                    // have cleared it.
                    if (!this.chkEnablePass.Checked) {
                        tmpXMLSubNode.InnerText = "0";
                    } else {
                        tmpXMLSubNode.InnerText = "1";
                    }
                } else {
                    tmpXMLSubNode.InnerText = "";
                    tmpXMLSubNode = tmpXMLNode.AppendChild(curXMLDoc.CreateElement("PwdActive"));
                    tmpXMLSubNode.InnerText = "0";
                }

                tmpXMLSubNode = tmpXMLNode.AppendChild(curXMLDoc.CreateElement("FieldMarker"));
                XmlNode tmpXMLSubNode2 = tmpXMLSubNode.AppendChild(curXMLDoc.CreateElement("Size"));
                tmpXMLSubNode2.InnerText = GlobalFile.MarkerSize.ToString();
                tmpXMLSubNode2 = tmpXMLSubNode.AppendChild(curXMLDoc.CreateElement("Color"));
                // ToArgb gives a signed int, so opaque colours come out negative. For example,
                // opaque red 0xFFFF0000 is written as -65536.
                tmpXMLSubNode2.InnerText = GlobalFile.MarkerColor.ToArgb().ToString();
                tmpXMLSubNode2 = tmpXMLSubNode.AppendChild(curXMLDoc.CreateElement("Mode"));
                tmpXMLSubNode2.InnerText = GlobalFile.MarkerMode.ToString();

                tmpXMLSubNode = tmpXMLNode.AppendChild(curXMLDoc.CreateElement("ToolTips"));
                tmpXMLSubNode.InnerText = (GlobalFile.ShowToolTips ? -1 : 0).ToString();
                tmpXMLSubNode = tmpXMLNode.AppendChild(curXMLDoc.CreateElement("RubberBand"));
                tmpXMLSubNode.InnerText = GlobalFile.RubberBandMode.ToString();

                tmpXMLSubNode = tmpXMLNode.AppendChild(curXMLDoc.CreateElement("IntelliVDF"));
                tmpXMLSubNode2 = tmpXMLSubNode.AppendChild(curXMLDoc.CreateElement("Active"));
                // The unchecked byte cast turns true into 255 and false into 0. All later flags
                // written this way (symbol library, variable wizard, proxy, NoOnlineConnection)
                // use the same 255/0 form.
                tmpXMLSubNode2.InnerText = unchecked((byte)(GlobalFile.IntelliVDFActive ? -1 : 0)).ToString();
                tmpXMLSubNode2 = tmpXMLSubNode.AppendChild(curXMLDoc.CreateElement("Scope"));
                tmpXMLSubNode2.InnerText = GlobalFile.IntelliVDFScope.ToString();
                tmpXMLSubNode2 = tmpXMLSubNode.AppendChild(curXMLDoc.CreateElement("Sensitivity"));
                tmpXMLSubNode2.InnerText = GlobalFile.IntelliVDFSensitivity.ToString();

                tmpXMLSubNode = tmpXMLNode.AppendChild(curXMLDoc.CreateElement("ShortCuts"));
                tmpXMLSubNode2 = tmpXMLSubNode.AppendChild(curXMLDoc.CreateElement("Project_Save"));
                // Each shortcut is written with the Keys enum's name form, not its numeric value.
                // Any reader must parse those names back.
                tmpXMLSubNode2.InnerText = GlobalFile.frmMain0.ProjectSaveToolStripMenuItem.ShortcutKeys.ToString();
                tmpXMLSubNode2 = tmpXMLSubNode.AppendChild(curXMLDoc.CreateElement("Project_Print"));
                tmpXMLSubNode2.InnerText = GlobalFile.frmMain0.ProjectPrintToolStripMenuItem.ShortcutKeys.ToString();
                tmpXMLSubNode2 = tmpXMLSubNode.AppendChild(curXMLDoc.CreateElement("Project_Test"));
                tmpXMLSubNode2.InnerText = GlobalFile.frmMain0.ProjectTestToolStripMenuItem.ShortcutKeys.ToString();
                tmpXMLSubNode2 = tmpXMLSubNode.AppendChild(curXMLDoc.CreateElement("Picture_Edit"));
                tmpXMLSubNode2.InnerText = GlobalFile.frmMain0.PictureEditToolStripMenuItem.ShortcutKeys.ToString();
                tmpXMLSubNode2 = tmpXMLSubNode.AppendChild(curXMLDoc.CreateElement("Picture_Edit_StdApp"));
                tmpXMLSubNode2.InnerText = GlobalFile.frmMain0.PictureEditStdAppToolStripMenuItem.ShortcutKeys.ToString();
                tmpXMLSubNode2 = tmpXMLSubNode.AppendChild(curXMLDoc.CreateElement("Communication_Channel"));
                tmpXMLSubNode2.InnerText = GlobalFile.frmMain0.CommunicationChannelToolStripMenuItem.ShortcutKeys.ToString();
                tmpXMLSubNode2 = tmpXMLSubNode.AppendChild(curXMLDoc.CreateElement("Communication_VDF"));
                tmpXMLSubNode2.InnerText = GlobalFile.frmMain0.CommunicationVDFToolStripMenuItem.ShortcutKeys.ToString();
                tmpXMLSubNode2 = tmpXMLSubNode.AppendChild(curXMLDoc.CreateElement("PageView"));
                tmpXMLSubNode2.InnerText = GlobalFile.frmMain0.AppearanceFullScreenToolStripMenuItem.ShortcutKeys.ToString();
                tmpXMLSubNode2 = tmpXMLSubNode.AppendChild(curXMLDoc.CreateElement("Zoom2X"));
                tmpXMLSubNode2.InnerText = GlobalFile.frmMain0.AppearanceZoom2xToolStripMenuItem.ShortcutKeys.ToString();
                tmpXMLSubNode2 = tmpXMLSubNode.AppendChild(curXMLDoc.CreateElement("Zoom4X"));
                tmpXMLSubNode2.InnerText = GlobalFile.frmMain0.AppearanceZoom4xToolStripMenuItem.ShortcutKeys.ToString();
                tmpXMLSubNode2 = tmpXMLSubNode.AppendChild(curXMLDoc.CreateElement("SearchFields"));
                tmpXMLSubNode2.InnerText = GlobalFile.frmMain0.FieldSearchToolStripMenuItem.ShortcutKeys.ToString();

                // Directories and the remote display path are written from GlobalFile, which was
                // filled from the text boxes above. Empty text gives an empty element.
                tmpXMLSubNode = tmpXMLNode.AppendChild(curXMLDoc.CreateElement("DefaultProjectDirectory"));
                tmpXMLSubNode.InnerText = GlobalFile.DefaultProjectDirectory;
                tmpXMLSubNode = tmpXMLNode.AppendChild(curXMLDoc.CreateElement("StyleDirectory"));
                tmpXMLSubNode.InnerText = GlobalFile.StyleDirectory;
                tmpXMLSubNode = tmpXMLNode.AppendChild(curXMLDoc.CreateElement("SymbolDirectory"));
                tmpXMLSubNode.InnerText = GlobalFile.SymbolDirectory;

                tmpXMLSubNode = tmpXMLNode.AppendChild(curXMLDoc.CreateElement("SymbolLibrary"));
                tmpXMLSubNode2 = tmpXMLSubNode.AppendChild(curXMLDoc.CreateElement("editSymbolsDefaultApp"));
                tmpXMLSubNode2.InnerText = unchecked((byte)(GlobalFile.EditSymbolsDefaultApp ? -1 : 0)).ToString();
                tmpXMLSubNode2 = tmpXMLSubNode.AppendChild(curXMLDoc.CreateElement("confirmOverwriteSymbols"));
                tmpXMLSubNode2.InnerText = unchecked((byte)(GlobalFile.ConfirmOverwriteSymbols ? -1 : 0)).ToString();
                tmpXMLSubNode2 = tmpXMLSubNode.AppendChild(curXMLDoc.CreateElement("confirmDeleteSymbols"));
                tmpXMLSubNode2.InnerText = unchecked((byte)(GlobalFile.ConfirmDeleteSymbols ? -1 : 0)).ToString();

                tmpXMLSubNode = tmpXMLNode.AppendChild(curXMLDoc.CreateElement("AdressierungsAssistent"));
                tmpXMLSubNode2 = tmpXMLSubNode.AppendChild(curXMLDoc.CreateElement("CreateGlobalnames"));
                tmpXMLSubNode2.InnerText = unchecked((byte)(GlobalFile.VarWiz_CreateGlobalnames ? -1 : 0)).ToString();
                tmpXMLSubNode2 = tmpXMLSubNode.AppendChild(curXMLDoc.CreateElement("OverwriteGlobalnames"));
                tmpXMLSubNode2.InnerText = unchecked((byte)(GlobalFile.VarWiz_OverwriteGlobalnames ? -1 : 0)).ToString();
                tmpXMLSubNode2 = tmpXMLSubNode.AppendChild(curXMLDoc.CreateElement("Active"));
                tmpXMLSubNode2.InnerText = unchecked((byte)(GlobalFile.VarWiz_active ? -1 : 0)).ToString();
                tmpXMLSubNode2 = tmpXMLSubNode.AppendChild(curXMLDoc.CreateElement("ExpertMode"));
                tmpXMLSubNode2.InnerText = unchecked((byte)(GlobalFile.VarWiz_ExpertMode ? -1 : 0)).ToString();
                tmpXMLSubNode2 = tmpXMLSubNode.AppendChild(curXMLDoc.CreateElement("DataRangeManually"));
                tmpXMLSubNode2.InnerText = unchecked((byte)(GlobalFile.VarWiz_DataRangeManually ? -1 : 0)).ToString();
                tmpXMLSubNode2 = tmpXMLSubNode.AppendChild(curXMLDoc.CreateElement("RegisterPlaceholder"));
                tmpXMLSubNode2.InnerText = unchecked((byte)(GlobalFile.VarWiz_RegisterPlaceholder ? -1 : 0)).ToString();

                // The script editor flags and UpdateURL are not edited by this dialog. Their
                // current GlobalFile values are written back so that clearing EditorSettings does
                // not lose them.
                tmpXMLSubNode = tmpXMLNode.AppendChild(curXMLDoc.CreateElement("Scripteditor"));
                tmpXMLSubNode2 = tmpXMLSubNode.AppendChild(curXMLDoc.CreateElement("UseIntellisense"));
                tmpXMLSubNode2.InnerText = GlobalFile.Script_use_Intellisense.ToString();
                tmpXMLSubNode2 = tmpXMLSubNode.AppendChild(curXMLDoc.CreateElement("UseGlobalNames"));
                tmpXMLSubNode2.InnerText = GlobalFile.Script_use_GlobalNames.ToString();
                tmpXMLSubNode2 = tmpXMLSubNode.AppendChild(curXMLDoc.CreateElement("UseAutoCompleter"));
                tmpXMLSubNode2.InnerText = GlobalFile.Script_use_AutoCompleter.ToString();
                tmpXMLSubNode2 = tmpXMLSubNode.AppendChild(curXMLDoc.CreateElement("UseAutoFormat"));
                tmpXMLSubNode2.InnerText = GlobalFile.Script_use_AutoFormat.ToString();

                tmpXMLSubNode = tmpXMLNode.AppendChild(curXMLDoc.CreateElement("ProxySettings"));
                tmpXMLSubNode2 = tmpXMLSubNode.AppendChild(curXMLDoc.CreateElement("UseProxy"));
                tmpXMLSubNode2.InnerText = unchecked((byte)(GlobalFile.UseProxy ? -1 : 0)).ToString();
                tmpXMLSubNode2 = tmpXMLSubNode.AppendChild(curXMLDoc.CreateElement("IP"));
                // ProxyIP is a string copied from txtAddress. Calling ToString on it keeps the
                // same text.
                tmpXMLSubNode2.InnerText = GlobalFile.ProxyIP.ToString();
                tmpXMLSubNode2 = tmpXMLSubNode.AppendChild(curXMLDoc.CreateElement("Usr"));
                tmpXMLSubNode2.InnerText = GlobalFile.ProxyUser;
                tmpXMLSubNode2 = tmpXMLSubNode.AppendChild(curXMLDoc.CreateElement("Pwd"));
                tmpXMLSubNode2.InnerText = GlobalFile.ProxyPwd;
                tmpXMLSubNode2 = tmpXMLSubNode.AppendChild(curXMLDoc.CreateElement("Domain"));
                tmpXMLSubNode2.InnerText = GlobalFile.ProxyDomain;
                tmpXMLSubNode2 = tmpXMLSubNode.AppendChild(curXMLDoc.CreateElement("NoOnlineConnection"));
                // This value comes from the checkbox directly, which matches
                // GlobalFile.NoOnlineConnection as set above.
                tmpXMLSubNode2.InnerText = unchecked((byte)(this.chkNoOnlineConnection.Checked ? -1 : 0)).ToString();

                tmpXMLSubNode = tmpXMLNode.AppendChild(curXMLDoc.CreateElement("RemoteDisplayExecutablePath"));
                tmpXMLSubNode.InnerText = GlobalFile.RemoteDisplayExecutablePath;

                tmpXMLSubNode = tmpXMLNode.AppendChild(curXMLDoc.CreateElement("UpdateURL"));
                tmpXMLSubNode.InnerText = GlobalFile.UpdateURL;

                // The whole document is saved in one call, so every change from this dialog
                // reaches the file together or not at all.
                curXMLDoc.Save(curPath);
            } catch (System.UnauthorizedAccessException ex) {
                // The specific access error is caught first so that it gets its own message. Both
                // handlers log the full exception text and show a localized warning, and then the
                // dialog still closes.
                GlobalFile.WriteToErrorLog(ex.ToString());
                Microsoft.VisualBasic.Interaction.MsgBox(GlobalFile.Language.GetString("*AccessErrorSettings"), Microsoft.VisualBasic.MsgBoxStyle.Exclamation, null);
            } catch (Exception ex) {
                GlobalFile.WriteToErrorLog(ex.ToString());
                Microsoft.VisualBasic.Interaction.MsgBox(GlobalFile.Language.GetString("*UnknownErrorSettings"), Microsoft.VisualBasic.MsgBoxStyle.Exclamation, null);
            }
        }

        /// <summary>
        /// Returns true when the grid checkbox differs from the stored RasterVisible flag.
        /// storeSettings relies on the stored flag still holding the old value.
        /// </summary>
        private bool GridStateChanged() {
            if (GlobalFile.RasterVisible == this.chkRaster.Checked) { // checkbox hat sich nicht verändert
                return false;
            } else { // checkbox hat sich geändert
                return true;
            }
        }

        /// <summary>
        /// Returns false only when the stored spacing is one of 5, 10, 15, 20 or 25 and the
        /// matching button is checked. Any other stored value, or a different button, returns true.
        /// For example, stored 10 with rdb15 checked breaks out of case 10 and returns true.
        /// </summary>
        private bool GridSizeChanged() {
            switch (GlobalFile.RasterAbstand) {
                case 5:
                    if (this.rdb5.Checked) // Wert hat sich nicht verändert
                    {
                        return false;
                    }
                    break;
                case 10:
                    if (this.rdb10.Checked) // Wert hat sich nicht verändert
                    {
                        return false;
                    }
                    break;
                case 15:
                    if (this.rdb15.Checked) // Wert hat sich nicht verändert
                    {
                        return false;
                    }
                    break;
                case 20:
                    if (this.rdb20.Checked) // Wert hat sich nicht verändert
                    {
                        return false;
                    }
                    break;
                case 25:
                    if (this.rdb25.Checked) // Wert hat sich nicht verändert
                    {
                        return false;
                    }
                    break;
            }
            return true;
        }

        /// <summary>
        /// Sets the tooltip flag and toolbox tooltips, then updates only the ToolTips element of
        /// VSettings.xml. Unlike storeSettings, it leaves the other EditorSettings entries in
        /// place.
        /// </summary>
        public void setToolTips(bool active) {
            GlobalFile.ShowToolTips = active;
            if (GlobalFile.frmToolbox0 != null)
                GlobalFile.frmToolbox0.Toolbox1.showItemToolTips = active;

            string curPath = System.IO.Path.Combine(GlobalFile.SysPath, "VSettings.xml");
            try {
                XmlDocument curXMLDoc = new XmlDocument();
                XmlNode tmpXMLNode = null;
                XmlNode tmpXMLNodeRoot = null;
                // When the file and the EditorSettings element already exist, a missing ToolTips
                // element is created first. The indexer then writes -1 or 0 into it.
                if (System.IO.File.Exists(curPath)) {
                    curXMLDoc.Load(curPath);
                    tmpXMLNodeRoot = curXMLDoc["ValvoTra_Settings"];
                    if (tmpXMLNodeRoot != null) {
                        tmpXMLNode = tmpXMLNodeRoot["EditorSettings"];
                        if (tmpXMLNode == null) {
                            tmpXMLNode = tmpXMLNodeRoot.AppendChild(curXMLDoc.CreateElement("EditorSettings"));
                        } else {
                            if (tmpXMLNode["ToolTips"] == null) {
                                tmpXMLNode.AppendChild(curXMLDoc.CreateElement("ToolTips"));
                            }
                            tmpXMLNode["ToolTips"].InnerText = (GlobalFile.ShowToolTips == true ? -1 : 0).ToString();
                        }
                    }
                } else {
                    // With no settings file, a minimal document is created that holds only the
                    // root, EditorSettings and ToolTips.
                    tmpXMLNodeRoot = curXMLDoc.AppendChild(curXMLDoc.CreateElement("ValvoTra_Settings"));
                    tmpXMLNode = tmpXMLNodeRoot.AppendChild(curXMLDoc.CreateElement("EditorSettings"));
                    tmpXMLNode.AppendChild(curXMLDoc.CreateElement("ToolTips"));
                    tmpXMLNode["ToolTips"].InnerText = (GlobalFile.ShowToolTips == true ? -1 : 0).ToString();
                }
                // Errors here are handled in the same way as in storeSettings: logged, shown as a
                // localized warning, and the file is left as it was.
                curXMLDoc.Save(curPath);

            } catch (System.UnauthorizedAccessException ex) {
                GlobalFile.WriteToErrorLog(ex.ToString());
                Microsoft.VisualBasic.Interaction.MsgBox(GlobalFile.Language.GetString("*AccessErrorSettings"), Microsoft.VisualBasic.MsgBoxStyle.Exclamation, null);
            } catch (Exception ex) {
                GlobalFile.WriteToErrorLog(ex.ToString());
                Microsoft.VisualBasic.Interaction.MsgBox(GlobalFile.Language.GetString("*UnknownErrorSettings"), Microsoft.VisualBasic.MsgBoxStyle.Exclamation, null);
            }
        }

        /// <summary>
        /// Settings are applied and saved before the form closes. Password errors show their
        /// messages during storeSettings, yet the dialog still closes.
        /// </summary>
        private void btnOK_Click(object sender, System.EventArgs e) {
            this.storeSettings();
            this.Close();
        }

        /// <summary>
        /// Closing without storeSettings leaves every GlobalFile value and the settings file
        /// unchanged.
        /// </summary>
        private void btnCancel_Click(object sender, System.EventArgs e) {
            this.Close();
        }

        /// <summary>
        /// Rates the new password on each keystroke. PasswordMeter returns a level, and the level
        /// picks the progress value, label text and colour.
        /// </summary>
        private void txtNewPass_TextChanged(object sender, System.EventArgs e) {
            int str = PasswordMeter.getPasswordStrength(this.txtNewPass.Text);
            // Level 0 shows 1 rather than 0, so the bar is never fully empty. Levels 1 to 4 show
            // 20 times the level: 20, 40, 60 and 80. Level 5 shows 99. Any other level leaves the
            // bar and label as they were.
            if (str == 0) {
                this.prgPasswordStrength.Value = 1;
                this.lblSafety.Text = GlobalFile.Language.GetString("*PwdVeryWeak");
                this.lblSafety.ForeColor = Color.DarkRed;
            } else if (str == 1) {
                this.prgPasswordStrength.Value = checked(str * 20);
                this.lblSafety.Text = GlobalFile.Language.GetString("*PwdWeak");
                this.lblSafety.ForeColor = Color.Red;
            } else if (str == 2) {
                this.prgPasswordStrength.Value = checked(str * 20);
                this.lblSafety.Text = GlobalFile.Language.GetString("*PwdMedium");
                this.lblSafety.ForeColor = Color.DarkOrange;
            } else if (str == 3) {
                this.prgPasswordStrength.Value = checked(str * 20);
                // Levels 2 and 3 share the medium text and differ only in colour: dark orange
                // versus orange.
                this.lblSafety.Text = GlobalFile.Language.GetString("*PwdMedium");
                this.lblSafety.ForeColor = Color.Orange;
            } else if (str == 4) {
                this.prgPasswordStrength.Value = checked(str * 20);
                this.lblSafety.Text = GlobalFile.Language.GetString("*PwdSafe");
                this.lblSafety.ForeColor = Color.Green;
            } else if (str == 5) {
                this.prgPasswordStrength.Value = 99;
                this.lblSafety.Text = GlobalFile.Language.GetString("*PwdVerySafe");
                this.lblSafety.ForeColor = Color.DarkGreen;
            }
        }

        /// <summary>
        /// Repeats the password change from storeSettings without the empty-input check and without
        /// touching chkEnablePass. Empty new and confirmation texts are equal, so with a verified
        /// current password the hash of an empty string would be stored.
        /// </summary>
        private void updatePwd() {
            // The confirmation must match first. Only then is the current password verified
            // against the stored hash.
            if (this.txtNewPass.Text == this.txtConfirmPass.Text) {
                if (GlobalFile.verifyMd5Hash(this.txtCurrentPass.Text, GlobalFile.EditorPwdHash)) {
                    GlobalFile.EditorPwdHash = GlobalFile.getMd5Hash(this.txtNewPass.Text);
                } else {
                    Microsoft.VisualBasic.Interaction.MsgBox(GlobalFile.Language.GetString("*PasswordWrong"), Microsoft.VisualBasic.MsgBoxStyle.OkOnly, null);
                }
            } else {
                Microsoft.VisualBasic.Interaction.MsgBox(GlobalFile.Language.GetString("*PasswordsDiff"), Microsoft.VisualBasic.MsgBoxStyle.OkOnly, null);
            }
        }
    }
}
