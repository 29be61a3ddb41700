/*
 * Menu handlers of the main window for help, communication and text dialogs, and for the view
 * settings. The view handlers show or hide the shared tool windows held in GlobalFile and persist
 * toolbar visibility in VSettings.xml under SysPath. The layout reset re-docks every tool window,
 * strips saved window data, deletes dockWindows.xml and restarts the program with the same
 * arguments. The layer menu maps the clicked text to a layer number for setLayer. setLayer updates
 * GlobalFile.Layers, drops hidden fields from markers, selections and the property grid in every
 * open picture window, forwards the change to each ZoomedImage, and refreshes the layer menu and
 * field explorer.
 */
using System;
using System.Diagnostics;
using System.Resources;
using System.Windows.Forms;
using System.Runtime.CompilerServices;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.Xml;
using System.IO;
using System.Linq;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using ValvoTra.My.Resources;
using ValvoTra.CustomPropertyGrid;

namespace ValvoTra
{
    public partial class frmMain : System.Windows.Forms.Form
    {












        //Variable, die das zur Zeit aktive Bildfenster speichert.
        //  Wenn alle Fenster geschlossen sind, hat die Variable den Wert "Nothing"
        private FrmBild _currentPicture;

        private void HelpContentToolStripMenuItem_Click(object sender, EventArgs e)
        {
            GlobalFile.CallHelp(this, 0x64);
        }

        private void Kommunikation_einstellen_Click(object sender, EventArgs e)
        {
            // The using block disposes the channel dialog as soon as its modal session ends.
            using (frmKanäle frmKanäle1 = new frmKanäle())
                frmKanäle1.ShowDialog();
        }


        private void TextInfoToolStripMenuItem_Click(object sender, EventArgs e)
        {
            frmInfotexte frmInfotexte1 = new frmInfotexte(0, 0);
            frmInfotexte1.ShowDialog();
        }

        private void TextOnlineToolStripMenuItem_Click(object sender, EventArgs e)
        {
            // Uses the project's shared default instance of the form rather than creating a new
            // one.
            ValvoTra.My.MyProject.Forms.frmOnlineTexte.ShowDialog();
        }

        private void AppearanceSymbolBarToolStripMenuItem_Click(object sender, EventArgs e)
        {
            // The checked state is flipped here by hand. The dock panel moves by the toolbar
            // height so it neither overlaps the toolbar nor leaves a gap: with a 25-pixel toolbar,
            // hiding it moves dockPanel up 25 and makes it 25 taller.
            if (AppearanceSymbolBarToolStripMenuItem.Checked)
            {
                AppearanceSymbolBarToolStripMenuItem.Checked = false;
                ToolStrip1.Visible = false;
                // With the toolbar hidden, the panel only needs room for the menu.
                ToolbarPanel.Height = MainMenu.Height;
                dockPanel.Top -= ToolStrip1.Height;
                dockPanel.Height += ToolStrip1.Height;
            }
            else
            {
                AppearanceSymbolBarToolStripMenuItem.Checked = true;
                ToolStrip1.Visible = true;
                ToolbarPanel.Height = MainMenu.Height + ToolStrip1.Height;
                dockPanel.Top += ToolStrip1.Height;
                dockPanel.Height -= ToolStrip1.Height;
            }

            // The new toolbar state is written back at once, so the UI has already changed even if
            // saving fails below.
            string SettingsFile = Path.Combine(GlobalFile.SysPath, "VSettings.xml");
            try
            {
                XmlDocument LanneTecSettings = new XmlDocument();
                XmlNode vs = null;
                XmlNode es = null;
                XmlNode VisBarChild = null;
                // If the file is missing, a fresh document gets the root and EditorSettings
                // elements. The lookups below then find them again.
                if (File.Exists(SettingsFile))
                {
                    LanneTecSettings.Load(SettingsFile);
                }
                else
                {
                    vs = LanneTecSettings.AppendChild(LanneTecSettings.CreateElement("ValvoTra_Settings"));
                    es = vs.AppendChild(LanneTecSettings.CreateElement("EditorSettings"));
                }
                // These lookups recreate any missing level, so a loaded file without the root,
                // EditorSettings or ToolbarVisible still ends up with the full path.
                vs = LanneTecSettings["ValvoTra_Settings"];
                if (vs is null)
                    vs = LanneTecSettings.AppendChild(LanneTecSettings.CreateElement("ValvoTra_Settings"));
                es = vs["EditorSettings"];
                if (es is null)
                    es = vs.AppendChild(LanneTecSettings.CreateElement("EditorSettings"));
                VisBarChild = es["ToolbarVisible"];
                if (VisBarChild is null)
                    VisBarChild = es.AppendChild(LanneTecSettings.CreateElement("ToolbarVisible"));
                // Negating 1 and casting to byte gives 255. The element therefore stores "255"
                // when the toolbar is visible and "0" when hidden.
                VisBarChild.InnerText = unchecked((byte)(-(ToolStrip1.Visible ? 1 : 0))).ToString();
                LanneTecSettings.Save(SettingsFile);
            }
            catch (UnauthorizedAccessException ue)
            {
                UnauthorizedAccessException ex = ue;
                GlobalFile.WriteToErrorLog(ex.ToString());
                Interaction.MsgBox(GlobalFile.Language.GetString("*AccessErrorSettings"), MsgBoxStyle.Exclamation);
            }
            catch (Exception exc)
            {
                Exception ex = exc;
                GlobalFile.WriteToErrorLog(ex.ToString());
                Interaction.MsgBox(GlobalFile.Language.GetString("*UnknownErrorSettings"), MsgBoxStyle.Exclamation);
            }
        }

        /// <summary>
        /// Each item's current tooltip text is used as the key into the language table and replaced
        /// by the translation. Separators are skipped.
        /// </summary>
        private void setSymbolBarToolTips()
        {
            {
                var withBlock = ToolStrip1;
                foreach (ToolStripItem TSI in withBlock.Items)
                {
                    if (!(TSI is ToolStripSeparator))
                        TSI.ToolTipText = GlobalFile.Language.GetString(TSI.ToolTipText);
                }
            }
        }

        private void AppearancePictureBarToolStripMenuItem_Click(object sender, EventArgs e)
        {
            // The window is hidden when the item ends up unchecked. Whichever of the container or
            // picture list items matches the list's current mode is unchecked with it.
            if (!AppearancePictureBarToolStripMenuItem.Checked)
            {
                {
                    var withBlock = GlobalFile.frmPictureListe0;
                    withBlock.Hide();
                    if (withBlock.CurrentMode == EditingMode.Container)
                    {
                        ContainerListToolStripMenuItem.Checked = false;
                    }
                    else
                    {
                        PictureListToolStripMenuItem.Checked = false;
                    }
                }
            }
            else
            {
                // The menu item to check is chosen from the mode the list had before it is
                // switched to Picture below.
                if (GlobalFile.frmPictureListe0.CurrentMode == EditingMode.Container)
                {
                    ContainerListToolStripMenuItem.Checked = true;
                }
                else
                {
                    PictureListToolStripMenuItem.Checked = true;
                }
                {
                    var withBlock1 = GlobalFile.frmPictureListe0;
                    withBlock1.Show();
                    withBlock1.setEditingMode(EditingMode.Picture);
                    // The list is filled according to the mode it reports after setEditingMode.
                    switch (withBlock1.CurrentMode)
                    {
                        case EditingMode.Picture:
                            {
                                withBlock1.AddProjekt2List();
                                break;
                            }
                        case EditingMode.Container:
                            {
                                withBlock1.AddContainers2List();
                                break;
                            }
                    }
                }
            }
        }

        private void FieldPropertiesToolStripMenuItem_Click(object sender, EventArgs e)
        {
            
            // Here a checked item hides the properties window, unlike the neighbouring handlers,
            // which show their window when checked.
            if (FieldPropertiesToolStripMenuItem.Checked)
            {
                GlobalFile.frmProperties0.Hide();
            }
            else
            {
                GlobalFile.frmProperties0.Show();
            }
        }
        
        private void AppearanceFieldBarToolStripMenuItem_Click(object sender, EventArgs e)
        {
            
            // Shows the field explorer when the item is checked and hides it otherwise.
            if (!AppearanceFieldBarToolStripMenuItem.Checked)
            {
                GlobalFile.frmFeldExplorer0.Hide();
            }
            else
            {
                GlobalFile.frmFeldExplorer0.Show();
            }
        }

        private void AppearanceToolboxToolStripMenuItem_Click(object sender, EventArgs e)
        {
            
            // Shows the toolbox when the item is checked and hides it otherwise.
            if (!AppearanceToolboxToolStripMenuItem.Checked)
            {
                GlobalFile.frmToolbox0.Hide();
            }
            else
            {
                GlobalFile.frmToolbox0.Show();
            }
        }

        /// <summary>
        /// Only runs after the user confirms. Re-docks every tool window to its default side,
        /// clears stored window settings, and restarts the application.
        /// </summary>
        private void AppearanceResetToolStripMenuItem_Click(object sender, EventArgs e)
        {
            
            if (Interaction.MsgBox(GlobalFile.Language.GetString("*SetDefaults"), MsgBoxStyle.Question | MsgBoxStyle.YesNo) == MsgBoxResult.Yes)
            {
                try
                {
                    GlobalFile.frmProperties0.Show(dockPanel, WeifenLuo.WinFormsUI.Docking.DockState.DockRight);
                    if (currentPicture is not null)
                    {
                        // SetProperties takes the field by ref, so it goes through a local and is
                        // written back in case the call replaces it.
                        var withBlock = currentPicture;
                        Feld loopVariable = withBlock.currentField;
                        GlobalFile.frmProperties0.SetProperties(ref loopVariable);
                        withBlock.currentField = loopVariable;
                    }
                    AppearanceSymbolBarToolStripMenuItem.Checked = true;
                    ToolStrip1.Visible = true;
                    ToolbarPanel.Height = MainMenu.Height + ToolStrip1.Height;
                    GlobalFile.frmToolbox0.Show(dockPanel, WeifenLuo.WinFormsUI.Docking.DockState.DockLeft);
                    GlobalFile.frmFeldExplorer0.Show(dockPanel, WeifenLuo.WinFormsUI.Docking.DockState.DockLeft);
                    if (currentPicture is not null)
                    {
                        // The current picture is selected in the picture list before the list is
                        // shown again.
                        int newindex = currentPicture.Nr;
                        GlobalFile.frmPictureListe0.setSelected(newindex);
                    }
                    GlobalFile.frmPictureListe0.Show(dockPanel, WeifenLuo.WinFormsUI.Docking.DockState.DockLeft);
                    GlobalFile.frm_ProjectTreeview0.Show(dockPanel, WeifenLuo.WinFormsUI.Docking.DockState.DockLeft);
                }
                catch (Exception exc)
                {
                    // A failure while re-docking is logged and shown, but the settings cleanup
                    // below still runs.
                    Exception ex = exc;
                    GlobalFile.WriteToErrorLog(ex.ToString());
                    Interaction.MsgBox(ex.Message, MsgBoxStyle.Exclamation);
                }

                // Alle Einstellungen aus der VSettings.xml löschen
                string SettingsFile = Path.Combine(GlobalFile.SysPath, "VSettings.xml");
                XmlDocument LanneTecSettings = new XmlDocument();
                try
                {
                    if (File.Exists(SettingsFile))
                    {
                        // Nothing is created or saved when the settings file does not exist.
                        LanneTecSettings.Load(SettingsFile);
                        XmlNode vs = LanneTecSettings["ValvoTra_Settings"];
                        if (vs is not null)
                        {
                            XmlNode wss = vs["ValvoTra_WindowSettings"];
                            if (wss is not null)
                            {
                                // RemoveAll drops every child and attribute of the window settings
                                // element but keeps the empty element itself.
                                wss.RemoveAll();
                            }
                        }
                        // alten Designspeicher löschen:
                        XmlNode pss = vs["LanneTecPaintSettings"];
                        // Only the named position, size and dock children are removed from the
                        // paint settings. Each lookup finds the first child of that name, so any
                        // other children stay in place.
                        if (pss is not null)
                        {
                            XmlNode vcs;
                            vcs = pss["xPos"];
                            if (vcs is not null)
                                pss.RemoveChild(vcs);
                            vcs = pss["yPos"];
                            if (vcs is not null)
                                pss.RemoveChild(vcs);
                            vcs = pss["Width"];
                            if (vcs is not null)
                                pss.RemoveChild(vcs);
                            vcs = pss["Height"];
                            if (vcs is not null)
                                pss.RemoveChild(vcs);
                            vcs = pss["DockState"];
                            if (vcs is not null)
                                pss.RemoveChild(vcs);
                            vcs = pss["ControlAlignment"];
                            if (vcs is not null)
                                pss.RemoveChild(vcs);
                            vcs = pss["FloatLocation"];
                            if (vcs is not null)
                                pss.RemoveChild(vcs);
                            vcs = pss["LastDockState"];
                            if (vcs is not null)
                                pss.RemoveChild(vcs);
                        }
                        LanneTecSettings.Save(SettingsFile);
                    }
                }
                catch (UnauthorizedAccessException ue)
                {
                    UnauthorizedAccessException ex = ue;
                    GlobalFile.WriteToErrorLog(ex.ToString());
                    Interaction.MsgBox(GlobalFile.Language.GetString("*AccessErrorSettings"), MsgBoxStyle.Exclamation);
                }
                catch (Exception exc)
                {
                    Exception ex = exc;
                    GlobalFile.WriteToErrorLog(ex.ToString());
                    Interaction.MsgBox(GlobalFile.Language.GetString("*UnknownErrorSettings"), MsgBoxStyle.Exclamation);
                }
                // Die dockWindows.xml löschen, wenn vorhanden
                if (File.Exists(Path.Combine(GlobalFile.SysPath, "dockWindows.xml")))
                {
                    // When dockWindows.xml exists, it is deleted, the dock defaults are applied,
                    // and VSettings.xml is deleted outright. The pruning above therefore only
                    // lasts when dockWindows.xml was absent.
                    File.Delete(Path.Combine(GlobalFile.SysPath, "dockWindows.xml"));
                    SetDockWindowDefaults();
                    if (File.Exists(Path.Combine(GlobalFile.SysPath, "VSettings.xml")))
                        File.Delete(Path.Combine(GlobalFile.SysPath, "VSettings.xml"));
                }
                {
                    // The restart rebuilds the argument string from the current command line.
                    // Arguments from index 1 on are wrapped in quotes if they contain a space or
                    // tab, and entries are joined by single spaces.
                    var withBlock = new Process();
                    ProcessStartInfo withBlock1 = withBlock.StartInfo;
                    string cmd = Environment.GetCommandLineArgs()[0];
                    string cmda = "";
                    int cmdal;
                    foreach (int cmdal_loopVariable in Enumerable.Range(0, Environment.GetCommandLineArgs().Length - 1 + 1))
                    {
                        cmdal = cmdal_loopVariable;
                        // Index 0 is the program itself and is not copied. Its separator is still
                        // appended, so args [prog, "a b", c] give ` "a b" c` with a leading space,
                        // and a bare [prog] gives an empty string.
                        if (cmdal > 0)
                        {
                            string arg = Environment.GetCommandLineArgs()[cmdal];
                            cmda = cmda + (arg.Contains(" ") || arg.Contains("\t") ? "\"" + arg + "\"" : arg);
                        }
                        if (cmdal < (Environment.GetCommandLineArgs().Length - 1))
                        {
                            cmda = cmda + " ";
                        }
                    }
                    // Starts the same program path the current process was launched with, directly
                    // rather than through the shell.
                    withBlock1.FileName = Environment.GetCommandLineArgs()[0];
                    withBlock1.Arguments = cmda;
                    withBlock1.WindowStyle = ProcessWindowStyle.Normal;
                    withBlock1.UseShellExecute = false;
                    withBlock1.RedirectStandardOutput = false;
                    withBlock1 = null;
                    // The new instance is started before this window is closed.
                    withBlock.Start();
                    this.Close();
                }
            }
        }

        private void Feld_Löschen_Click(object sender, EventArgs e)
        {
            
            // Does nothing when no picture window is active.
            if (currentPicture is not null)
            {
                currentPicture.DeleteSelectedObject();
            }
        }

        private void LayerGenerellToolStripMenuItem_DropDownItemClicked(System.Object sender, ToolStripItemClickedEventArgs e)
        {
            
            // Only menu items are handled. The text is compared case-sensitively against the names
            // of layers 0 to 15, then against the translated entries for all layers and for all
            // off. The first match wins, so duplicate layer names resolve to the lower index.
            if (e.ClickedItem is ToolStripMenuItem)
            {
                string s = e.ClickedItem.Text;
                int nr;
                if (Operators.CompareString(s, GlobalFile.Layers[0].ToString(), false) == 0)
                {
                    nr = 0;
                }
                else if (Operators.CompareString(s, GlobalFile.Layers[1].ToString(), false) == 0)
                {
                    nr = 1;
                }
                else if (Operators.CompareString(s, GlobalFile.Layers[2].ToString(), false) == 0)
                {
                    nr = 2;
                }
                else if (Operators.CompareString(s, GlobalFile.Layers[3].ToString(), false) == 0)
                {
                    nr = 3;
                }
                else if (Operators.CompareString(s, GlobalFile.Layers[4].ToString(), false) == 0)
                {
                    nr = 4;
                }
                else if (Operators.CompareString(s, GlobalFile.Layers[5].ToString(), false) == 0)
                {
                    nr = 5;
                }
                else if (Operators.CompareString(s, GlobalFile.Layers[6].ToString(), false) == 0)
                {
                    nr = 6;
                }
                else if (Operators.CompareString(s, GlobalFile.Layers[7].ToString(), false) == 0)
                {
                    nr = 7;
                }
                else if (Operators.CompareString(s, GlobalFile.Layers[8].ToString(), false) == 0)
                {
                    nr = 8;
                }
                else if (Operators.CompareString(s, GlobalFile.Layers[9].ToString(), false) == 0)
                {
                    nr = 9;
                }
                else if (Operators.CompareString(s, GlobalFile.Layers[10].ToString(), false) == 0)
                {
                    nr = 10;
                }
                else if (Operators.CompareString(s, GlobalFile.Layers[11].ToString(), false) == 0)
                {
                    nr = 11;
                }
                else if (Operators.CompareString(s, GlobalFile.Layers[12].ToString(), false) == 0)
                {
                    nr = 12;
                }
                else if (Operators.CompareString(s, GlobalFile.Layers[13].ToString(), false) == 0)
                {
                    nr = 13;
                }
                else if (Operators.CompareString(s, GlobalFile.Layers[14].ToString(), false) == 0)
                {
                    nr = 14;
                }
                else if (Operators.CompareString(s, GlobalFile.Layers[15].ToString(), false) == 0)
                {
                    nr = 15;
                }
                else if (Operators.CompareString(s, GlobalFile.Language.GetString("*Layer_All"), false) == 0)
                {
                    nr = -1;
                }
                else if (Operators.CompareString(s, GlobalFile.Language.GetString("*Layer_AllOff"), false) == 0)
                {
                    nr = -2;
                }
                else
                {
                    // Text that matches nothing leaves every layer unchanged.
                    return;
                }
                // The new visibility is the opposite of the item's current check state. For
                // example, clicking a checked layer 3 calls setLayer(3, false).
                setLayer(nr, !((ToolStripMenuItem)e.ClickedItem).Checked);
            }
        }

        /// <summary>
        /// nr is a layer index from 0 to 15, -1 for all on, or -2 for all off. Any other value
        /// returns without changes. Every exception is only logged, and the remaining steps are
        /// skipped.
        /// </summary>
        public void setLayer(int nr, bool visible)
        {
            try
            {
                // Range(1, Length - 1) yields indices 1 to Length - 1, so with 16 layers it covers
                // 1 to 15 and layer 0 is never switched by all on or all off.
                if (nr == -1)
                {
                    int i;
                    foreach (int i_loopVariable in Enumerable.Range(1, GlobalFile.Layers.Length - 1))
                    {
                        i = i_loopVariable;
                        if (!GlobalFile.Layers[i].isVisible)
                            GlobalFile.Layers[i].isVisible = true;
                    }
                }
                else if (nr == -2)
                {
                    int i;
                    foreach (int i_loopVariable in Enumerable.Range(1, GlobalFile.Layers.Length - 1))
                    {
                        i = i_loopVariable;
                        if (GlobalFile.Layers[i].isVisible)
                            GlobalFile.Layers[i].isVisible = false;
                    }
                    // Auf allen offenen Bildfenstern alle selektierten Objekt deselektieren
                    foreach (var f in dockPanel.Contents)
                    {
                        if (f is FrmBild)
                        {
                            var fb = (FrmBild)f;
                            fb.Marker_Visible(false);
                            fb.currentField = null;
                            if (fb.selectedFields.Count > 0)
                            {
                                foreach (Feld fd in fb.selectedFields)
                                {
                                    fd.isMarkiert = false;
                                }
                                fb.selectedFields.Clear();
                            }
                        }
                        // Felder Propertygrid auf Null setzen
                        if (GlobalFile.frmProperties0 is not null)
                        {
                            Feld TempFeld = null;
                            GlobalFile.frmProperties0.SetProperties(ref TempFeld);
                        }
                    }
                }
                else if (nr >= 0 && nr <= 15)
                {
                    // Schicht setzen
                    GlobalFile.Layers[nr].isVisible = visible;
                    // Hiding a layer above 0 deselects its objects everywhere. Hiding layer 0 only
                    // changes its flag.
                    if (nr > 0) // Im Eingabelayer bleiben nicht sichtbare Objekte verfügbar
                    {
                        // Wenn nicht sichtbar: die Selektierung alle Objekte dieses Layers in allen Projektbildern aufheben
                        if (!visible)
                        {
                            foreach (var f in dockPanel.Contents)
                            {
                                if (f is FrmBild)
                                {
                                    var fb = (FrmBild)f;
                                    // hat das Bild das Feld angezeigt, wird es gelöscht
                                    if (fb.currentField is not null && fb.currentField.Layer == nr)
                                    {
                                        fb.Marker_Visible(false);
                                        fb.currentField = null;
                                        if (GlobalFile.frmProperties0 is not null)
                                        {
                                            Feld TempFeld = null;
                                            GlobalFile.frmProperties0.SetProperties(ref TempFeld);
                                        }
                                    }
                                    if (fb.selectedFields.Count > 0)
                                    {
                                        // Matching fields are collected first and removed
                                        // afterwards, so the selection is not changed while it is
                                        // being enumerated.
                                        var fde = new List<Feld>();
                                        foreach (var fd in fb.selectedFields)
                                        {
                                            if (fd.Layer == nr)
                                            {
                                                fd.isMarkiert = false;
                                                fde.Add(fd);
                                            }
                                        }
                                        foreach (var fd in fde)
                                        {
                                            fb.selectedFields.Remove(fd);
                                        }
                                        fde = null;
                                    }
                                }
                                if (GlobalFile.frmProperties0 is not null)
                                {
                                    // Damit sich alles aktualisiert, müssen bei Mehrfachselektion die nicht sichtbaren Objekte entfernt werden
                                    List<Feld> ld_tmp = new List<Feld>();
                                    // The grid is reloaded with only the selected objects that are
                                    // not on the hidden layer. Wrappers with nothing inside are
                                    // dropped too.
                                    foreach (cPropertyDescriptorWrapper w in GlobalFile.frmProperties0.PropertyGrid.SelectedObjects)
                                    {
                                        if (w.Unwrap is not null && ((Feld)w.Unwrap).Layer != nr)
                                        {
                                            ld_tmp.Add((Feld)w.Unwrap);
                                        }
                                    }
                                    GlobalFile.frmProperties0.SetMultiProperties(ld_tmp);
                                    ld_tmp = null;
                                }
                            }
                        }
                    }
                }
                else
                {
                    // falscher wert
                    return;
                }
                // Each picture window's zoomed image is looked up by the control key ZOOMEDIMAGE
                // and receives the same nr and flag, including -1 and -2.
                foreach (var v in dockPanel.Contents)
                {
                    if (v is FrmBild)
                    {
                        var c = ((FrmBild)v).ScrollPanel.Controls["ZOOMEDIMAGE"];
                        if (c is not null && c is ZoomedImage)
                        {
                            ((ZoomedImage)c).SetLayer(nr, visible);
                        }
                    }
                }
                // bei den Testbildfenstern den Marker ebenfalls ausblenden
                foreach (var v in GlobalFile.frmMain0.dockPanel.Contents)
                {
                    // A second pass over the main form's dock panel hides the marker and clears
                    // the grid selection wherever the current field sits on the layer just hidden.
                    if (v is FrmBild && ((FrmBild)v).currentField is not null && ((FrmBild)v).currentField.Layer == nr && !visible)
                    {
                        ((FrmBild)v).Marker_Visible(false);
                        GlobalFile.frmProperties0.PropertyGrid.SelectedObject = null;
                    }
                }
                // Menu check marks are refreshed after every change. The field explorer is
                // refreshed only if it exists and has not been disposed.
                SetLayerMenuItems();
                if (GlobalFile.frmFeldExplorer0 is not null && !GlobalFile.frmFeldExplorer0.IsDisposed)
                    GlobalFile.frmFeldExplorer0.UpdateLayers();
            }
            catch (Exception e)
            {
                // Errors are only written to the log. No message is shown to the user.
                Exception ex = e;
                GlobalFile.WriteToErrorLog(ex.ToString());
            } // Fehler -> Abbruch
        }
    }
}
