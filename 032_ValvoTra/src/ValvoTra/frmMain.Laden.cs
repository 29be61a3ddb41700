/*
 * Starts the main window: it translates the menus, wires the recent-project entries, loads a
 * project and restores the docked window layout. A file path given on the command line is loaded
 * first; otherwise the top recent project is used, and a demo project is added to the list when
 * that list is empty. The dock layout is read from dockWindows.xml through
 * GetContentFromPersistString, which rebuilds picture windows from the recent project's
 * openPictures list. Otherwise SetDockWindowDefaults places the tool windows. loadRecentProject
 * switches to another project from the menu, using LockAndLoadPictures to disable the form and
 * show progress while pictures reopen.
 */
using System;
using System.Drawing;
using System.Windows.Forms;
using Microsoft.VisualBasic.CompilerServices;
using Microsoft.VisualBasic;
using WeifenLuo.WinFormsUI.Docking;

namespace ValvoTra
{
    public partial class frmMain : System.Windows.Forms.Form
    {
        /// <summary>
        /// Runs once when the form loads, with a splash screen up until the end. Startup work runs
        /// in a set order: menu text, recent-project menu, project loading, dock layout, menu check
        /// marks, window position, then the change flag. A later step may depend on windows that an
        /// earlier step showed or restored.
        /// </summary>
        private void MDI_Load(object sender, System.EventArgs e)
        {
            frmSplashScreen splashForm = new frmSplashScreen();
            splashForm.Show();
            Mysettings.ProhibitDtd = true;
            // Menu text is looked up through GlobalFile.Language.GetString, with the current text
            // used as the key.
            this.disableMenuItems();
            foreach (System.Windows.Forms.ToolStripMenuItem menuItem in this.MainMenu.Items)
            {
                // Only top-level entries get the "&" prefix, which WinForms reads as the Alt-key
                // mnemonic marker. The loops below translate three more levels of drop-down items,
                // and skip separators and other non-drop-down items.
                menuItem.Text = Conversions.ToString("&" + GlobalFile.Language.GetString(menuItem.Text));
                foreach (System.Windows.Forms.ToolStripItem dropDownItem in menuItem.DropDownItems)
                {
                    if (dropDownItem is System.Windows.Forms.ToolStripDropDownItem)
                    {
                        System.Windows.Forms.ToolStripDropDownItem tsmi_DropDownItem = (System.Windows.Forms.ToolStripDropDownItem)dropDownItem;
                        tsmi_DropDownItem.Text = Conversions.ToString(GlobalFile.Language.GetString(dropDownItem.Text));

                        foreach (System.Windows.Forms.ToolStripItem dropDownItem2 in tsmi_DropDownItem.DropDownItems)
                        {
                            if (dropDownItem2 is System.Windows.Forms.ToolStripMenuItem)
                            {
                                System.Windows.Forms.ToolStripMenuItem tsmi_DropDownItem2 = (System.Windows.Forms.ToolStripMenuItem)dropDownItem2;
                                tsmi_DropDownItem2.Text = Conversions.ToString(GlobalFile.Language.GetString(tsmi_DropDownItem2.Text));
                                foreach (System.Windows.Forms.ToolStripItem dropDownItem3 in tsmi_DropDownItem2.DropDownItems)
                                {
                                    if (dropDownItem3 is System.Windows.Forms.ToolStripMenuItem)
                                    {
                                        dropDownItem3.Text = Conversions.ToString(GlobalFile.Language.GetString(dropDownItem3.Text));
                                    }
                                }
                            }
                        }
                    }
                }
            }
            // Feld_Neu is translated on its own, two levels deep. The inner loop casts every child
            // to ToolStripMenuItem without a type check.
            foreach (System.Windows.Forms.ToolStripItem item in Feld_Neu.DropDownItems)
            {
                if (item is System.Windows.Forms.ToolStripMenuItem)
                {
                    item.Text = Conversions.ToString(GlobalFile.Language.GetString(item.Text));
                    System.Windows.Forms.ToolStripMenuItem tsmi_Item = (System.Windows.Forms.ToolStripMenuItem)item;
                    foreach (System.Windows.Forms.ToolStripMenuItem tsmi_Item2 in tsmi_Item.DropDownItems)
                    {
                        tsmi_Item2.Text = Conversions.ToString(GlobalFile.Language.GetString(tsmi_Item2.Text));
                    }
                }
            }


            // UpdateListInMenu takes the menu item by ref, so it goes through a local and is
            // written back in case the call replaces it.
            System.Windows.Forms.ToolStripMenuItem projectMenu = ProjectGenerellToolStripMenuItem;
            GlobalFile.recentProjects.UpdateListInMenu(ref projectMenu);
            ProjectGenerellToolStripMenuItem = projectMenu;

            // Only entries whose text starts with a digit are recent-project items, because
            // loadRecentProject reads that leading number to find the list index. Removing the
            // handler before adding it leaves exactly one subscription, even if the item was
            // already wired.
            foreach (System.Windows.Forms.ToolStripItem item in ProjectGenerellToolStripMenuItem.DropDownItems)
            {
                if (item is System.Windows.Forms.ToolStripMenuItem)
                {
                    System.Windows.Forms.ToolStripMenuItem tsmi_Item = (System.Windows.Forms.ToolStripMenuItem)item;
                    if (char.IsNumber(tsmi_Item.Text[0]))
                    {
                        tsmi_Item.Click -= loadRecentProject;
                        tsmi_Item.Click += loadRecentProject;
                    }
                }
            }

            // args[0] is the program path, so a second element means a file was passed in.
            string[] args = Environment.GetCommandLineArgs();
            if (args.Length > 1)
            {
                // wenn dieses Programm von aussen gestartet wird (z.B. HTML-Editor), soll standardmäßig das geladen werden
                // was der Aufrufer uns übergibt, nicht das in der Config-Datei letztmalig historisch aufgelaufene
                if (System.IO.File.Exists(args[1]))
                {
                    // The project folder is taken to sit next to the project file and share its
                    // name. For example, C:\Data\Foo.prj gives Projectname Foo, Path C:\Data\Foo
                    // and Filename C:\Data\Foo.prj.
                    GlobalFile.glbProject.Projectname = System.IO.Path.GetFileNameWithoutExtension(args[1]);
                    GlobalFile.glbProject.Path = System.IO.Path.Combine(System.IO.Path.GetDirectoryName(args[1]), GlobalFile.glbProject.Projectname);
                    GlobalFile.glbProject.Filename = args[1];
                    // Temp folders are cleaned before LoadProject reads the project, so old undo
                    // data is not carried into the new session.
                    DeletePrjTempFolders();
                    if (GlobalFile.LoadProject(ref GlobalFile.glbProject))
                    {
                        GlobalFile.frmPictureListe0.AddProjekt2List();
                        if (GlobalFile.frmPictureListe0 != null)
                            GlobalFile.frmPictureListe0.Activate();
                        if (GlobalFile.frm_ProjectTreeview0 != null)
                        {
                            GlobalFile.frm_ProjectTreeview0.VonAussenFüllen();
                            GlobalFile.frm_ProjectTreeview0.Activate();
                        }
                    }
                    else
                    {
                        // The splash screen is closed first so that it does not cover the error
                        // box.
                        splashForm.Close();
                        Interaction.MsgBox(GlobalFile.Language.GetString("*ErrorLoadingProject") + ":" + "\r\n" + "\r\n" + GlobalFile.glbProject.Filename , MsgBoxStyle.OkOnly);
                    }
                    // The saved layout is restored whether or not the project loaded. Each entry
                    // in the XML is mapped back to a window by GetContentFromPersistString.
                    if (System.IO.File.Exists(System.IO.Path.Combine(GlobalFile.SysPath, "dockWindows.xml")))
                    {
                        DeserializeDockContent m_deserializeDockContent = new DeserializeDockContent(this.GetContentFromPersistString);
                        dockPanel.LoadFromXml(System.IO.Path.Combine(GlobalFile.SysPath, "dockWindows.xml"), m_deserializeDockContent);
                    }
                    else
                    {
                        this.SetDockWindowDefaults();
                    }
                }
            }
            // ansonsten entweder letztes Projekt, oder CALLARO_Demo : Normalfall!
            else
            {
                try
                {
                    string str, str2, str3;

                    // An empty recent list, or a blank name at the top of it, falls back to a
                    // fixed project under AppPath\Projekte. That project is added only if its .prj
                    // file exists. It is given pictures 0 and 1, with 1 set as active.
                    if (GlobalFile.recentProjects[0] == null || GlobalFile.recentProjects[0].Name.Length == 0)
                    {
                        str = "_CALLARO_Demo";
                        str2 = GlobalFile.AppPath + "Projekte\\" + str;
                        str3 = GlobalFile.AppPath + "Projekte\\" + str + ".prj";
                        if (System.IO.File.Exists(str3))
                        {
                            RecentProject recentProject = new RecentProject(str3, str2, str);
                            recentProject.addPicture(0);
                            recentProject.addPicture(1);
                            recentProject.ActivePicture = 1;
                            GlobalFile.recentProjects.add(recentProject);
                        }
                    }
                    // Checked again because adding the demo project above can fail when its file
                    // is missing.
                    if (GlobalFile.recentProjects[0] != null)
                    {
                        GlobalFile.glbProject.Projectname = GlobalFile.recentProjects[0].Name;
                        GlobalFile.glbProject.Path = GlobalFile.recentProjects[0].Path;
                        GlobalFile.glbProject.Filename = GlobalFile.recentProjects[0].fileName;
                        
                        // Temp folders are removed before LoadProject, the same as in the
                        // command-line path.
                        DeletePrjTempFolders();
                        if (GlobalFile.LoadProject(ref GlobalFile.glbProject))
                        {
                            if (GlobalFile.frmPictureListe0 != null)
                            {
                                GlobalFile.frmPictureListe0.AddProjekt2List();
                                if (GlobalFile.frmPictureListe0.Visible)
                                    GlobalFile.frmPictureListe0.Activate();
                            }
                            if (GlobalFile.frm_ProjectTreeview0 != null)
                            {
                                GlobalFile.frm_ProjectTreeview0.VonAussenFüllen();
                                GlobalFile.frm_ProjectTreeview0.Activate();
                            }
                        }
                        else
                        {
                            splashForm.Close();
                            Interaction.MsgBox(GlobalFile.Language.GetString("*ErrorLoadingProject") + ":" + "\r\n" + "\r\n" + GlobalFile.glbProject.Filename, MsgBoxStyle.OkOnly);

                        }
                        if (System.IO.File.Exists(System.IO.Path.Combine(GlobalFile.SysPath, "dockWindows.xml")))
                        {
                            // During LoadFromXml, every FrmBild entry asks
                            // GetContentFromPersistString for the next picture in
                            // recentProjects[0].openPictures. The loop afterwards brings the
                            // picture whose Nr equals ActivePicture to the front.
                            DeserializeDockContent m_deserializeDockContent = new DeserializeDockContent(this.GetContentFromPersistString);
                            dockPanel.LoadFromXml(System.IO.Path.Combine(GlobalFile.SysPath, "dockWindows.xml"), m_deserializeDockContent);

                            // The loop stops at the first match; if no picture window has that
                            // number, no picture is activated.
                            foreach (var o in GlobalFile.frmMain0.dockPanel.Documents)
                            {
                                var dc = o as DockContent;
                                if (dc is FrmBild && ((FrmBild)dc).Nr == GlobalFile.recentProjects[0].ActivePicture)
                                {
                                    dc.Activate();
                                    break;
                                }
                            }
                        }
                        else
                        {
                            this.SetDockWindowDefaults();
                        }

                    }
                    else
                    //another restore option if the user deletes the project from the combobox
                    {
                        // No recent project is left, so the layout is restored without any picture
                        // windows. GetContentFromPersistString_NoPics has no FrmBild case.
                        if (System.IO.File.Exists(System.IO.Path.Combine(GlobalFile.SysPath, "dockWindows.xml")))
                        {
                            DeserializeDockContent m_deserializeDockContent = new DeserializeDockContent(this.GetContentFromPersistString_NoPics);
                            dockPanel.LoadFromXml(System.IO.Path.Combine(GlobalFile.SysPath, "dockWindows.xml"), m_deserializeDockContent);
                        }
                        else
                        {
                            this.SetDockWindowDefaults();
                        }
                    }


                }
                catch (System.Exception ex)
                {
                    // error handling !
                    this.SetDockWindowDefaults();
                    // Any exception in the fallback branch restores the default dock positions
                    // first, so the tool windows still appear before the error is logged and
                    // shown.
                    GlobalFile.WriteToErrorLog(ex.ToString());
                    splashForm.Close();
                    Interaction.MsgBox(ex.ToString(), MsgBoxStyle.OkOnly);

                }
            }

            // The layer window is only touched if an instance already exists; getInstance is not
            // called just to create one.
            if (frmLayerProperties.hasInstance)
            {
                frmLayerProperties.getInstance().loadLayers();
            }

            // The ToolTips check mark is set from GlobalFile.ShowToolTips.
            Appearance_ToolTipsToolStripMenuItem.Checked = GlobalFile.ShowToolTips;
            GlobalFile.frmFeldExplorer0.loadCellSettings();
            GlobalFile.frmPictureListe0.loadCellSettings();
            GlobalFile.frm_ProjectTreeview0.loadsettings();

            // The Appearance check marks are derived from the dock states after restoring, so a
            // window that is hidden shows up as unchecked. The picture-list item and its duplicate
            // in PictureListToolStripMenuItem are kept the same.
            AppearancePictureBarToolStripMenuItem.Checked = GlobalFile.frmPictureListe0.DockState != DockState.Hidden;
            PictureListToolStripMenuItem.Checked = AppearancePictureBarToolStripMenuItem.Checked;

            AppearanceFieldBarToolStripMenuItem.Checked = GlobalFile.frmFeldExplorer0.DockState != DockState.Hidden;
            AppearanceToolboxToolStripMenuItem.Checked = GlobalFile.frmToolbox0.DockState != DockState.Hidden;
            AppearanceFieldPropertiesToolStripMenuItem.Checked = GlobalFile.frmProperties0.DockState != DockState.Hidden;
            // DockState.Unknown means the tree view was never placed on the dock panel, for
            // example when the layout file had no entry for it. In that case it is shown docked
            // left and its menu item is marked checked.
            if (GlobalFile.frm_ProjectTreeview0.DockState == DockState.Unknown)
            {
                GlobalFile.frm_ProjectTreeview0.Show(this.dockPanel, DockState.DockLeft);
                AppearanceTreeviewToolStripMenuItem.Checked = true;
            }
            else
            {
                AppearanceTreeviewToolStripMenuItem.Checked = GlobalFile.frm_ProjectTreeview0.DockState != DockState.Hidden;
            }

            // After the saved form state is applied, negative Left and Top values are clamped to 0
            // so the window's top-left corner is not placed above or left of the origin.
            GlobalFile.LoadFormState(this);
            if (this.Left < 0)
                this.Left = 0;
            if (this.Top < 0)
                this.Top = 0;
            setSymbolBarToolTips();
            ModApi.ReduceMemory();
            // StartUp is set to false only after everything above has run.
            splashForm.Close();
            GlobalFile.StartUp = false;

            tmrMemory.Start();
            SetShortcutDisplayStrings();
            // The change flag is cleared first, dropping whatever the loading steps set. It is
            // then raised again only if temp images were kept in DeletePrjTempFolders or if fields
            // were renumbered during loading. fieldsRenumbered is reset so that it applies only to
            // this load.
            GlobalFile.SetChangeFlag(false);
            GlobalFile.SetChangeFlag(_forceChangeFlagOnStartup || GlobalFile.fieldsRenumbered);
            GlobalFile.fieldsRenumbered = false;
        }

        /// <summary>
        /// Deletes the project's PaintUndoRedo folder without asking. If a tmpImg folder exists, it
        /// asks the user first. Choosing No deletes it; choosing Yes keeps it and sets
        /// _forceChangeFlagOnStartup, so MDI_Load later marks the project as changed. Any exception
        /// is only logged, so loading continues. A null project path skips everything.
        /// </summary>
        private void DeletePrjTempFolders()
        {
            try
            {
                if (GlobalFile.glbProject.Path != null)
                {
                    string path = System.IO.Path.Combine(GlobalFile.glbProject.Path, "PaintUndoRedo");
                    if (System.IO.Directory.Exists(path))
                    {
                        System.IO.Directory.Delete(path, true);
                    }
                    path = System.IO.Path.Combine(GlobalFile.glbProject.Path, "tmpImg");
                    if (System.IO.Directory.Exists(path))
                    {
                        // The main form is made topmost before the question is shown.
                        TopMost = true;
                        if (Interaction.MsgBox(GlobalFile.Language.GetString("*deleteTempFiles"), MsgBoxStyle.YesNo | MsgBoxStyle.Question) == MsgBoxResult.No)
                        {
                            System.IO.Directory.Delete(path, true);
                        }
                        else
                        {
                            _forceChangeFlagOnStartup = true;
                        }
                    }
                    path = null;
                }
            }
            catch (System.Exception ex)
            {
                // error handling !
                GlobalFile.WriteToErrorLog(ex.ToString());
            }
        }

        /// <summary>
        /// Default layout used when there is no dockWindows.xml or when restoring fails. Every tool
        /// window is docked left, except Properties, which is docked right. The layer window is
        /// shown only if an instance exists.
        /// </summary>
        private void SetDockWindowDefaults()
        {
            GlobalFile.frmFeldExplorer0.Show(dockPanel, DockState.DockLeft);
            GlobalFile.frmToolbox0.Show(dockPanel, DockState.DockLeft);
            GlobalFile.frmPictureListe0.Show(dockPanel, DockState.DockLeft);
            GlobalFile.frm_ProjectTreeview0.Show(dockPanel, DockState.DockLeft);
            GlobalFile.frmProperties0.Show(dockPanel, DockState.DockRight);
            if (frmLayerProperties.hasInstance)
            {
                frmLayerProperties.getInstance().Show(dockPanel, DockState.DockLeft);
            }
        }

        /// <summary>
        /// Callback for dockPanel.LoadFromXml: it maps each saved persist string, compared against
        /// full type names, to the window that should fill that place.
        /// </summary>
        private IDockContent GetContentFromPersistString(string persistString)
        {
            // The first call, when State is 0, sets the picture index used below to 1. The finally
            // block always leaves State at 1 afterwards, so this reset happens only on the first
            // call.
            lock (pr)
            {
                try
                {
                    if (pr.State == 0)
                    {
                        pr.State = 2;
                        pp = 1;
                    }
                    else if (pr.State == 2)
                        throw new IncompleteInitialization();
                }
                finally
                {
                    pr.State = 1;
                }
            }

            // The step added to the picture index after each FrmBild entry.
            int dstride = 1;

            // CompareString with false does a binary comparison and returns 0 on an exact match.
            // Tool windows are returned as their existing single instances, so no duplicates are
            // created.
            if (0 == Operators.CompareString(persistString, typeof(frmProperties).ToString(), false))
                return GlobalFile.frmProperties0;
            else if (0 == Operators.CompareString(persistString, typeof(frmToolBox).ToString(), false))
                return GlobalFile.frmToolbox0;
            else if (0 == Operators.CompareString(persistString, typeof(frmPictureListe).ToString(), false))
                return GlobalFile.frmPictureListe0;
            else if (0 == Operators.CompareString(persistString, typeof(frmFeldExplorer).ToString(), false))
                return GlobalFile.frmFeldExplorer0;
            else if (0 == Operators.CompareString(persistString, typeof(frm_ProjectTreeview).ToString(), false))
                return GlobalFile.frm_ProjectTreeview0;
            else if (0 == Operators.CompareString(persistString, typeof(frmLayerProperties).ToString(), false))
                return frmLayerProperties.getInstance();
            else if (0 == Operators.CompareString(persistString, typeof(FrmBild).ToString(), false))
            //recreates the pictures of the picture list window in the docked space
            {   
                // Each saved FrmBild entry takes the next value from openPictures, and only values
                // above 0 are loaded. For example, with openPictures [0, 3, -1, 2] and the index
                // starting at 1: the first entry loads picture 3, the second gets null for -1, the
                // third loads 2, and a fourth is past the end and gets null. The index moves on in
                // every case, giving 2, 3, 4 and then 5.
                if (GlobalFile.recentProjects[0] != null)
                {
                    if (pp <= GlobalFile.recentProjects[0].openPictures.Count - 1)
                        if (GlobalFile.recentProjects[0].openPictures[pp] > 0) //active pictures has values 1,2,3 unactive pictures -1 or 0!
                        {
                            FrmBild p = Load_Existing_Picture(GlobalFile.recentProjects[0].fileName, GlobalFile.recentProjects[0].openPictures[pp]);
                            pp += dstride;
                            return p;
                        }
                    pp += dstride;
                }
                return null;
            }

            else if (0 == Operators.CompareString(persistString, typeof(frmLanneTecPaint).ToString(), false))
                return frmLanneTecPaint.getInstance();
            else
                return null;
        }


        /// <summary>
        /// Same mapping as GetContentFromPersistString, used when no recent project is left. It has
        /// no FrmBild case, so saved picture entries reach the final else and get null. Its own
        /// state object and index start the same way as in the other callback.
        /// </summary>
        private IDockContent GetContentFromPersistString_NoPics(string persistString)
        {
            lock (pu)
            {
                try
                {
                    if (pu.State == 0)
                    {
                        pu.State = 2;
                        pq = 1;
                    }
                    else if (pu.State == 2)
                        throw new IncompleteInitialization();
                }
                finally
                {
                    pu.State = 1;
                }
            }

            if (0 == Operators.CompareString(persistString, typeof(frmProperties).ToString(), false))
                return GlobalFile.frmProperties0;
            else if (0 == Operators.CompareString(persistString, typeof(frmToolBox).ToString(), false))
                return GlobalFile.frmToolbox0;
            else if (0 == Operators.CompareString(persistString, typeof(frmPictureListe).ToString(), false))
                return GlobalFile.frmPictureListe0;
            else if (0 == Operators.CompareString(persistString, typeof(frmFeldExplorer).ToString(), false))
                return GlobalFile.frmFeldExplorer0;
            else if (0 == Operators.CompareString(persistString, typeof(frm_ProjectTreeview).ToString(), false))
                return GlobalFile.frm_ProjectTreeview0;
            else if (0 == Operators.CompareString(persistString, typeof(frmLayerProperties).ToString(), false))
                return frmLayerProperties.getInstance();
            else if (0 == Operators.CompareString(persistString, typeof(frmLanneTecPaint).ToString(), false))
                return frmLanneTecPaint.getInstance();
            else
                return null;
        }

        /// <summary>
        /// Click handler for the numbered recent-project menu items. It asks to save the current
        /// project, closes that project's windows, loads the chosen project, reopens its pictures,
        /// moves it to the top of the list and rebuilds the menu.
        /// </summary>
        public void loadRecentProject(object sender, System.EventArgs e)
        {
            int tmp;
            // The list index comes from the first two characters of the clicked item's text,
            // parsed with Val, minus 1. For example, "3 Foo" gives "3 ", Val 3, index 2, and "10
            // Bar" gives index 9. The text is read through late binding on sender.
            tmp = (int)Math.Round(Conversion.Val(Conversions.ToString(NewLateBinding.LateGet(sender, null, "Text", new object[] { }, null, null, null)).Substring(0, 2)) - 1.0);

            try
            {
                // Tree-view refresh is suppressed while windows are closed and opened. The success
                // path and the catch block both turn it back on.
                GlobalFile.IgnoreTreeviewFresh = true;
                this.ClearUndoStack();

                Form x = null;

                // If more than one frmVDFGruppe is open, only the last one found in OpenForms is
                // closed.
                foreach (Form frm in My.MyProject.Application.OpenForms)
                {
                    if (frm is frmVDFGruppe) { x = frm;}
                }

                if (x != null)
                {
                    x.Close();
                    x.Dispose();
                }
                Close_All_Script_Windows();
                Close_FB_Windows();

                // The save prompt appears only when there are unsaved changes and the project path
                // is not empty. Yes saves. No discards the unsaved temp images by deleting tmpImg.
                // Cancel ends the switch and keeps the current project open.
                if (GlobalFile.ChangeFlag() && GlobalFile.glbProject.Path != null && String.Compare(GlobalFile.glbProject.Path, String.Empty, false) != 0)
                {
                    frmSaveDialog f = new frmSaveDialog(GlobalFile.glbProject.Path, 0);
                    f.ShowDialog();
                    DialogResult m_X = f.DialogResult;
                    f.Dispose();
                    f = null;
                    if (m_X == DialogResult.Yes)
                    {
                        GlobalFile.SaveProject(ref GlobalFile.glbProject);
                    }
                    else if (m_X == DialogResult.No)
                    {
                        try
                        {
                            var path = System.IO.Path.Combine(GlobalFile.glbProject.Path, "tmpImg");
                            if (System.IO.Directory.Exists(path))
                            {
                                System.IO.Directory.Delete(path, true);
                            }
                            path = null;
                        }
                        catch (System.Exception ex)
                        {
                            // error handling !
                            Interaction.MsgBox(ex.ToString(), MsgBoxStyle.OkOnly);
                            GlobalFile.WriteToErrorLog(ex.ToString());
                        }
                    }
                    else if (m_X == DialogResult.Cancel)
                    {
                        return;
                    }
                }

                // Called while glbProject still holds the previous project, before the new
                // project's data is copied in below.
                this.UpdateOpenPictureList();

                // jetzt das ausgewählte Projekt laden

                //aktuelle Projektdaten
                GlobalFile.glbProject.Projectname = GlobalFile.recentProjects[tmp].Name;
                GlobalFile.glbProject.Path = GlobalFile.recentProjects[tmp].Path;
                GlobalFile.glbProject.Filename = GlobalFile.recentProjects[tmp].fileName;


                // The previous project's picture windows are closed after the new project data is
                // set and before LoadProject runs.
                this.closeOpenPictures();

                if (GlobalFile.LoadProject(ref GlobalFile.glbProject))
                {
                    if (GlobalFile.frmPictureListe0 != null)
                    {
                        GlobalFile.frmPictureListe0.AddProjekt2List();
                        if (GlobalFile.frmPictureListe0.Visible)
                            GlobalFile.frmPictureListe0.Activate();
                    }
                    if (GlobalFile.frm_ProjectTreeview0 != null)
                    { 
                        // The second tree view is hidden while pictures load. It is shown again
                        // after VonAussenFüllen has refilled it, or in the catch block.
                        GlobalFile.frm_ProjectTreeview0.TreeView2.Visible = false;
                    }
               
                    // try to recreate pictures that were open in the last session

                    //Bildlade-Balken ..während man am Aufbauen der aktuellen Seiten ist



                    var x2 = LockAndLoadPictures(true, GlobalFile.recentProjects[tmp].openPictures.Count);

                    for (int i = 0, loopTo = GlobalFile.recentProjects[tmp].openPictures.Count - 1; i <= loopTo; i++)
                    {
                        Load_Existing_Picture(GlobalFile.glbProject.Filename, GlobalFile.recentProjects[tmp].openPictures[i]);
                        x2.SetValue(i);
                    }

                    // Unlocking closes the progress form and enables this form again.
                    this.LockAndLoadPictures(false, 0);

                    //restore an active picture

                    foreach (var o in GlobalFile.frmMain0.dockPanel.Documents)
                    {
                        var dc = o as DockContent;
                        if (dc is FrmBild && ((FrmBild)dc).Nr == GlobalFile.recentProjects[tmp].ActivePicture)
                        {
                            dc.Activate();
                            break;
                        }
                    }

                    if (GlobalFile.recentProjects[tmp] != null)
                    {
                        // MoveToTop changes the list order, so the numbers in the menu text no
                        // longer match the old positions. That is why the menu is rebuilt and the
                        // handlers are re-wired below.
                        GlobalFile.recentProjects.MoveToTop(GlobalFile.recentProjects[tmp].fileName);
                    }

                    System.Windows.Forms.ToolStripMenuItem projectMenu = ProjectGenerellToolStripMenuItem;
                    GlobalFile.recentProjects.UpdateListInMenu(ref projectMenu);
                    ProjectGenerellToolStripMenuItem = projectMenu;

                    // Menüeinträge neu auslegen nach MoveToTop
                    foreach (System.Windows.Forms.ToolStripItem item in ProjectGenerellToolStripMenuItem.DropDownItems)
                    {
                        if (item is System.Windows.Forms.ToolStripMenuItem)
                        {
                            System.Windows.Forms.ToolStripMenuItem tsmi_Item = (System.Windows.Forms.ToolStripMenuItem)item;
                            if (char.IsNumber(tsmi_Item.Text[0]))
                            {
                                tsmi_Item.Click -= loadRecentProject;
                                tsmi_Item.Click += loadRecentProject;
                            }
                        }
                    }


                    GlobalFile.IgnoreTreeviewFresh = false;

                    if (GlobalFile.frm_ProjectTreeview0 != null)
                    {
                        GlobalFile.frm_ProjectTreeview0.VonAussenFüllen();
                        GlobalFile.frm_ProjectTreeview0.Activate();
                    }

                    if (GlobalFile.frm_ProjectTreeview0 != null)
                    {
                        GlobalFile.frm_ProjectTreeview0.TreeView2.Visible = true;
                    }
                    GlobalFile.SetChangeFlag(false);
                }
                else
                {
                    Interaction.MsgBox(GlobalFile.Language.GetString("*ErrorLoadingProjectFile") + ":" + "\r\n" + "\r\n" + GlobalFile.glbProject.Filename, MsgBoxStyle.OkOnly);
                }
            }
            catch (System.Exception ex)
            {
                // error handling !
                this.LockAndLoadPictures(false, 0);
                GlobalFile.IgnoreTreeviewFresh = false;
                if (GlobalFile.frm_ProjectTreeview0 != null)
                {
                    GlobalFile.frm_ProjectTreeview0.TreeView2.Visible = true;
                }
                GlobalFile.WriteToErrorLog(ex.ToString());
                Interaction.MsgBox(ex.ToString(), MsgBoxStyle.OkOnly);
            }
        }

        /// <summary>
        /// When lock is true, it disables this form and shows a progress form with picCount steps
        /// and a localized caption. The stored progress form is returned so the caller can call
        /// SetValue on it. When lock is false, it closes and disposes that form if it is still
        /// alive, then enables this form. Calling with false when nothing was locked only
        /// re-enables the form.
        /// </summary>
        private frmLoading LockAndLoadPictures(bool @lock, int picCount = 0)
        {

            if (@lock)
            {
                Enabled = false;
                pw = new frmLoading(this, picCount, GlobalFile.Language.GetString("*loadingRecentPics"), Color.FromArgb(255, 0, 114, 188), Color.FromArgb(255, 123, 180, 217), new Font(FontFamily.GenericSansSerif, 16.0f, FontStyle.Bold, GraphicsUnit.Pixel));
                pw.Show();
            }
            else
            {
                if (pw != null && !pw.IsDisposed)
                {
                    pw.Close();
                    pw.Dispose();
                }
                Enabled = true;

            }

            return pw;
        }
    }
}
