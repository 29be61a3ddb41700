/*
 * Part of the main form: it forwards undo and redo actions to the shared _undoRedoStack and, after
 * each push, undo or redo, sets the Undo and Redo menu items to match the stack's counts. Most of
 * the remaining handlers open option, editor or check windows, or add a new chart, timeline or
 * line-diagram field to the active picture when one exists. A timer watches the process's
 * window-handle count and can offer to close the project and restart the editor.
 * Create_PictureNavigation builds a Graphviz graph of the jumps between the project's pictures,
 * renders it with dot.exe and opens the result.
 */
using System;
using System.Collections;
using System.Drawing;
using System.IO;
using System.Threading;
using System.Windows.Forms;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using WeifenLuo.WinFormsUI.Docking;

namespace ValvoTra
{
    public partial class frmMain : Form
    {
        /// <summary>
        /// Adds the entry only when the stack exists, then always re-syncs the menu items, so the
        /// menus stay disabled when there is no stack.
        /// </summary>
        public void PushToUndoStack(UndoRedoObject undoRedoObject)
        {
            if (_undoRedoStack != null) _undoRedoStack.Add(undoRedoObject);
            CheckUndoRedoStackSize();
        }

        /// <summary>
        /// Only empties the stack; unlike push, undo and redo, it does not call
        /// CheckUndoRedoStackSize.
        /// </summary>
        public void ClearUndoStack()
        {
            if (_undoRedoStack != null) _undoRedoStack.Clear();
        }

        /// <summary>
        /// The null-guarded stack performs the undo, and the following check re-evaluates both
        /// counts, because undoing one step usually makes a redo available.
        /// </summary>
        private void Undo()
        {
            if (_undoRedoStack != null) _undoRedoStack.Undo();
            CheckUndoRedoStackSize();
        }

        private void Redo()
        {
            if (_undoRedoStack != null) _undoRedoStack.Redo();
            CheckUndoRedoStackSize();
        }

        /// <summary>
        /// Enables each menu item only while its stack has at least one entry. For example,
        /// UndoCount 2 and RedoCount 0 turn Undo on and Redo off. The field-level menu items copy
        /// those states, so both pairs always agree.
        /// </summary>
        private void CheckUndoRedoStackSize()
        {
            if (_undoRedoStack != null)
            {
                mnuUndo.Enabled = _undoRedoStack.UndoCount > 0;
                mnuRedo.Enabled = _undoRedoStack.RedoCount > 0;
            }
            else
            {
                mnuUndo.Enabled = false;
                mnuRedo.Enabled = false;
            }

            FieldUndoToolStripMenuItem.Enabled = mnuUndo.Enabled;
            FieldRedoToolStripMenuItem.Enabled = mnuRedo.Enabled;
        }

        /// <summary>
        /// Forwards to the stack so that stored entries refer to refNew in place of refOld. The
        /// optional undoRedoObject defaults to null and is passed through unchanged.
        /// </summary>
        public void ExchangeUndoRedoFieldReference(Feld refOld, Feld refNew, UndoRedoObject undoRedoObject = null)
        {
            if (_undoRedoStack != null) _undoRedoStack.ExchangeFieldReference(refOld, refNew, undoRedoObject);
        }


        /// <summary>
        /// The SortedList orders the field numbers ascending. It is keyed by FeldNummer, so two
        /// fields with the same number make Add throw an ArgumentException.
        /// </summary>
        private void RefreshFieldsInPicture_ZORDER(object sender, EventArgs e)
        {
            // Order by Fieldnumber to get LowNumber Fields on TOP - Highnumber Fields on Bottom

            SortedList sortedList = new SortedList();

            foreach (Control c in currentPicture.MyPicture.Controls)

                if (c is Feld)
                    sortedList.Add(((Feld)c).FeldNummer, ((Feld)c).FeldNummer);

            // Goes through the numbers in ascending order and brings the matching field to the
            // front on each pass. A later BringToFront puts its field above those raised earlier.
            // Every field is refreshed on every pass, so with n fields there are n×n refreshes.
            for (int i = 0; i <= sortedList.Keys.Count - 1; i++)
                // alle Felder im Bild
                foreach (Control c in currentPicture.MyPicture.Controls)
                    if (c is Feld)
                    {
                        c.Refresh();
                        c.Update();
                        // FeldNummer is compared with the sorted key through the VB runtime's
                        // object equality, with binary (not text) comparison.
                        if (Operators.ConditionalCompareObjectEqual(((Feld)c).FeldNummer, sortedList.GetKey(i), false))
                            ((Feld)c).BringToFront();
                    }

            sortedList = null;
        }

        /// <summary>
        /// A modal dialog is only hidden when it closes, not disposed, so it is disposed explicitly
        /// after ShowDialog returns.
        /// </summary>
        private void TextReportToolStripMenuItem_Click(object sender, EventArgs e)
        {
            // Textmeldungen Statistik setzen

            frmOption_MeldeStatistik mf = new frmOption_MeldeStatistik();
            mf.ShowDialog();
            mf.Dispose();
        }




        private void TextLWHeadersToolStripMenuItem_Click(object sender, EventArgs e)
        {
            frmOption_DBHeaders mf = new frmOption_DBHeaders();
            mf.ShowDialog();
            mf.Dispose();




        }

        /// <summary>
        /// Any exception while the gestures dialog is created or shown is recorded in the VB error
        /// state, cleared at once and otherwise ignored. The finally block disposes the form in
        /// every case.
        /// </summary>
        private void PictureGesturesToolStripMenuItem_Click(object sender, EventArgs e)
        {
            frmGestures mf = null;

            try
            {
                mf = new frmGestures();
                mf.ShowDialog();
            }

            catch (Exception ex)
            {
                ProjectData.SetProjectError(ex);
                ProjectData.ClearProjectError();
            }
            finally
            {
                if (mf != null)
                {
                    mf.Dispose();
                    mf = null;
                }
            }
        }

        /// <summary>
        /// Opened modeless with Show, so this handler returns immediately and the window stays open
        /// beside the main form.
        /// </summary>
        private void ToolStripMenuItem2_Click(object sender, EventArgs e)
        {
            frmCheckProject mf = new frmCheckProject();
            mf.Show();

        }




        private void FieldStylesToolStripMenuItem_Click(object sender, EventArgs e)
        {
            frmStyles Frm = null;

            // Opens the styles dialog in saveStyle mode. A failure is written to the global error
            // log instead of being shown, and the form is disposed in the finally block either
            // way.
            try
            {
                Frm = new frmStyles(StyleDialogMode.saveStyle);
                Frm.ShowDialog();
            }
            catch (Exception ex)
            {
                ProjectData.SetProjectError(ex);
                Exception eX = ex;
                GlobalFile.WriteToErrorLog(eX.ToString());
                ProjectData.ClearProjectError();
            }
            finally
            {
                if (Frm != null)
                {
                    Frm.Dispose();
                    Frm = null;
                }
            }
        }

        /// <summary>
        /// Hovering over the item records its help topic ID in m_HelpTopicID. The other MouseMove
        /// handlers below do the same for their own items.
        /// </summary>
        private void ToolStripMenuItem2_MouseMove(object sender, MouseEventArgs e)
        {
            m_HelpTopicID = 1499;
        }

        /// <summary>
        /// Reuses the menu handler with null arguments, so the toolbar button and the menu item
        /// take the same path.
        /// </summary>
        private void SymbolManager_Aufrufen_ToolStripButton_Click(object sender, EventArgs e)
        {
            SymbolManager_Aufruf_ToolStripMenuItem_Click(null, null);
        }

        /// <summary>
        /// getInstance returns the editor window shared by its callers. A minimized window is
        /// restored before Show and BringToFront, so the user always gets a visible window in
        /// front.
        /// </summary>
        private void FB_Editor_ToolStripButton_Click(object sender, EventArgs e)
        {
            frm_FB_EDITOR mf = frm_FB_EDITOR.getInstance();
            mf.ShowInTaskbar = true;
            if (mf.WindowState == FormWindowState.Minimized)
                mf.WindowState = FormWindowState.Normal;
            mf.Show();
            mf.BringToFront();
        }




        private void FBToolStripMenuItem_Click(object sender, EventArgs e)
        {
            FB_Editor_ToolStripButton_Click(null, null);
        }

        /// <summary>
        /// Several menu entries add the same field types; each one does nothing when no picture is
        /// active.
        /// </summary>
        private void FieldtypechartToolStripMenuItem_Click(object sender, EventArgs e)
        {
            if (currentPicture != null)
                currentPicture.addNewField(new Feld_Chart());
        }

        private void FieldtypeTimelineToolStripMenuItem_Click(object sender, EventArgs e)
        {
            if (currentPicture != null)
                currentPicture.addNewField(new Feld_TimeLine());
        }

        private void FieldtypeliniendiagrammToolStripMenuItem_Click(object sender, EventArgs e)
        {
            if (currentPicture != null)
                currentPicture.addNewField(new Feld_LinienDiagramm());
        }

        private void FieldtypeChartToolStripMenuItem1_Click_1(object sender, EventArgs e)
        {
            if (currentPicture != null)
                currentPicture.addNewField(new Feld_Chart());
        }

        private void field_type_liniendiagramm_Click(object sender, EventArgs e)
        {
            if (currentPicture != null)
                currentPicture.addNewField(new Feld_LinienDiagramm());
        }

        private void field_type_chart_Click(object sender, EventArgs e)
        {
            if (currentPicture != null)
                currentPicture.addNewField(new Feld_Chart());
        }

        /// <summary>
        /// The path is wrapped in quotes so that Explorer gets a project folder whose path contains
        /// spaces as one argument. Errors from starting Explorer are silently discarded.
        /// </summary>
        private void Project_PathopenToolStripMenuItem_Click(object sender, EventArgs e)
        {
            try
            {
                Interaction.Shell("explorer.exe \"" + GlobalFile.glbProject.Path + "\"", AppWinStyle.NormalFocus, false, -1);
            }
            catch (Exception ex)
            {
                ProjectData.SetProjectError(ex);
                Exception eX = ex;
                ProjectData.ClearProjectError();
            }
        }

        private void newField_timeline_Click(object sender, EventArgs e)
        {
            if (currentPicture != null)
                currentPicture.addNewField(new Feld_TimeLine());
        }




        private void ExportProjectSanddeleteToolStripMenuItem_Click(object sender, EventArgs e)
        {
            ExportProjectS_and_delete();
        }

        /// <summary>
        /// Runs once, because the timer turns itself off. Setting TopMost briefly and then clearing
        /// it lifts the main window above other windows without leaving it pinned on top.
        /// </summary>
        private void Timer1_Tick(object sender, EventArgs e)
        {
            Timer1.Enabled = false;
            TopMost = true;
            BringToFront();
            TopMost = false;
        }

        /// <summary>
        /// Reads the item's Checked state to decide whether the project tree window is hidden or
        /// shown and brought to the front.
        /// </summary>
        private void AppearanceTreeviewToolStripMenuItem_Click(object sender, EventArgs e)
        {
            if (!AppearanceTreeviewToolStripMenuItem.Checked)
                GlobalFile.frm_ProjectTreeview0.Hide();
            else
            {
                GlobalFile.frm_ProjectTreeview0.Show();
                GlobalFile.frm_ProjectTreeview0.BringToFront();
            }
        }

        /// <summary>
        /// The two entries open the same dialog, with mode argument 0 or 1.
        /// </summary>
        private void FrmFeldtexteVerschiebenToolStripMenuItem_Click(object sender, EventArgs e)
        {
            frmFeldtexte_Verschieben mf = new frmFeldtexte_Verschieben(0);
            mf.ShowDialog();
        }

        private void FrmFeldtexteVerschiebenToolStripMenuItem1_Click(object sender, EventArgs e)
        {
            frmFeldtexte_Verschieben mf = new frmFeldtexte_Verschieben(1);
            mf.ShowDialog();
        }

        /// <summary>
        /// The timer is stopped for the duration of the check so the message box cannot be stacked
        /// by further ticks, and it is re-enabled at the end and on the cancel path.
        /// </summary>
        private void Timer_Handle_überwachung_Tick(object sender, EventArgs e)
        {
            Timer_Handle_überwachung.Enabled = false;
            int int1 = ModApi.GetUsedHandles(1);
            // abfrage bei über :9600

            if (int1 > 9600)
            {
                // Adds up the child controls of every docked picture window, so the message
                // reports the field count next to the handle count.
                int cnt = 0;

                foreach (Form f in dockPanel.Contents)
                    if (f is FrmBild)
                        cnt = cnt + ((FrmBild)f).MyPicture.Controls.Count;

                string text = "window Handles=" + int1.ToString();
                text = text + " , Fields =" + cnt.ToString()+"\r\n\r\n";
                text = text + GlobalFile.Language.GetString("*restartEditor_lowHandles");

                // On Yes, all pictures but one are closed and the project is closed. If that close
                // was cancelled, the timer restarts and nothing else happens.
                var x = Interaction.MsgBox(text, MsgBoxStyle.YesNo | MsgBoxStyle.Critical, null);
                if (x == MsgBoxResult.Yes)
                {
                    // close picture, then close program


                    closeOpenPictures_except_one();
                    this.closeCurrentProject(false);
                    if (_closeCancelled)
                    {
                        Timer_Handle_überwachung.Enabled = true;
                        return;
                    }

                    // updater.exe from the application folder is started hidden with "-s". The
                    // change flag is then cleared before the form and the global main form are
                    // closed.
                    System.Diagnostics.Process proc = new System.Diagnostics.Process();

                    System.Diagnostics.ProcessStartInfo procinfo = proc.StartInfo;
                    {
                        var withBlock = procinfo;
                        withBlock.FileName = Path.Combine(GlobalFile.AppPath, "updater.exe");
                        withBlock.Arguments = "-s";
                        withBlock.UseShellExecute = true;
                        withBlock.WindowStyle = System.Diagnostics.ProcessWindowStyle.Hidden;
                    }
                    proc.Start();
                    GlobalFile.SetChangeFlag(false);
                    this.Close();
                    GlobalFile.frmMain0.Close();
                }
            }
            Timer_Handle_überwachung.Enabled = true;

            

        }

        private void PictureNavigationToolStripMenuItem_Click(object sender, EventArgs e)
        {
            Create_PictureNavigation();
        }

        /// <summary>
        /// Builds a Graphviz "strict digraph" in two strings: txt2 holds the header and node
        /// definitions, txt holds the edges. They are joined with the nodes first. The graph is
        /// written to a temporary .dot file and rendered by dot.exe. The makeXXX flags choose the
        /// output format; only makePDF is true, and its block runs last, so PDF wins.
        /// </summary>
        public void Create_PictureNavigation()
        {
            Bild_Navigation I = default(Bild_Navigation);
            Bild_Navigation k;
            Bild_Navigation j = default(Bild_Navigation);
            bool makePNG = false;
            bool makeEPS = false;
            bool makePDF = true;
            bool makeSVG = false;

            int zahl = 0;

            bool fehler = false;
            bool beidseitig;
            string txtUnbekannt = "";
            ArrayList Bildliste = new ArrayList();
            Hashtable hsBilder = new Hashtable();
            // erstes Bild:

            bool protokollbild;
            // The project's start picture is the first entry in Bildliste and is added whether or
            // not it is a protocol picture.
            I.BildNR = GlobalFile.glbProject.Startbild;

            GlobalFile.Check_BildNavigation(ref I);

            Bildliste.Add(I);
            if (GlobalFile.glbProject.Proto != 0)
            {
                protokollbild = true;
            }
            else
            {
                protokollbild = false;
            }
            string txt = "";
            string txt2 = "";
            string txtHelp = "";

            // Extra options passed to dot.exe ahead of the format and output arguments.
            txtHelp = txtHelp + " -x Ln1000";
            txt2 = txt2 + "strict digraph {\r\n";
            txt2 = txt2 + "graph[rankdir=LR, center=true, margin=0.5, nodesep=0.5, ranksep=0.7]\r\n";

            // The label pads the picture number to four digits; picture 7 named "Main" becomes
            // "[0007] Main". Node identifiers come from Number_2_AlphabetString of the zero-based
            // index (BildNR - 1), and the edges below reuse the same identifiers.
            string name = "[" + (I.BildNR).ToString("0000") + "] " + GlobalFile.glbProject.BildNamen[I.BildNR - 1];
            if (name.Length < 1)
                name = "BILD-" + I.BildNR.ToString();

            txt2 = txt2 + GlobalFile.Number_2_AlphabetString(I.BildNR - 1) + " [label=\"" + name + "\" color=Blue, fontcolor=DarkGreen, fontsize=16, shape=rect, style=rounded]\r\n";
            // When the project has a protocol setting, a grey placeholder node is declared, and
            // each protocol picture gets an edge from it.
            if (protokollbild)
            {
                txt2 = txt2 + "PROTOCOLLPLACEHOLDER [label=\"" + GlobalFile.Language.GetString("*Option_Protocoll") + "\" color=LightGrey, fontcolor=Black, fontsize=12, shape=box, style=filled]\r\n";
            }
            // CompareString treats null as an empty string, so the scan runs only when the project
            // name is non-empty.
            if (Operators.CompareString(GlobalFile.glbProject.Projectname, null, false) != 0)
            {
                int i = 0;
                // Visits slots 0 to 9998 and counts a picture as present when its
                // background-picture entry is non-empty; slot i is picture number i + 1.
                do
                {
                    if (Operators.CompareString(GlobalFile.glbProject.BildBackgroundPicture[i], null, false) != 0)
                    {
                        j.BildNR = i + 1;
                        if (protokollbild)
                        {
                            if (GlobalFile.is_picture_protocollpicture(j.BildNR))
                            {
                                txt = txt + "PROTOCOLLPLACEHOLDER -> " + GlobalFile.Number_2_AlphabetString(j.BildNR - 1) + ";\r\n";
                            }
                        }
                        // The start picture already has its blue node. Every other present picture
                        // gets a black node and is checked for navigation data. It is queued for
                        // the edge pass only when it is neither a protocol picture nor marked
                        // KeinSprung.
                        if (j.BildNR != I.BildNR)
                        {
                            j.Protokollbild = false;
                            GlobalFile.Check_BildNavigation(ref j);
                            if (!j.Protokollbild)
                            {
                                if (!j.KeinSprung)
                                    Bildliste.Add(j);
                            }
                            string name2 = "[" + (j.BildNR).ToString("0000") + "] " + GlobalFile.glbProject.BildNamen[j.BildNR - 1];
                            string name21 = "";
                            name21 = GlobalFile.Number_2_AlphabetString(j.BildNR - 1);
                            txt2 = txt2 + name21 + " [label=\"" + name2 + "\" color=Black, fontcolor=Black, fontsize=12, shape=rect, style=rounded]\r\n";
                        }
                        // hsBilder records every present picture by number, including excluded
                        // ones, so it can later tell whether a jump target exists. If
                        // Hashtable.Add finds a duplicate key it throws, and that is reported in a
                        // message box.
                        try
                        {
                            hsBilder.Add(j.BildNR, j);
                        }
                        catch (Exception ex)
                        {
                            ProjectData.SetProjectError(ex);
                            Exception EX = ex;
                            Interaction.MsgBox("darf nicht sein Bild doppelt !\r\n" + EX.ToString());
                            ProjectData.ClearProjectError();
                        }
                    }

                    i = i + 1;
                }
                while (i <= 9998);
            }

           
            // Zweites Bild ...............
            foreach (Bild_Navigation akBildliste in Bildliste)
            {
                // Second pass: draws the outgoing edges of each queued picture, starting from its
                // zero-based node index.
                j = akBildliste;
                // Basis Bild
                int index= j.BildNR-1;

                
                if (j.AbsolutSprung.Count > 0)
                {

                    // weit echter Sprung
                    for (int i = 0; i <= j.AbsolutSprung.Count - 1; i++)
                    {
                        zahl = 0;
                        // AbsolutSprung keys are zero-based targets; key 4 means picture 5, which
                        // is looked up in hsBilder as 5 and drawn as node
                        // Number_2_AlphabetString(4).
                        zahl = Conversions.ToInteger(j.AbsolutSprung.GetKey(i));

                        if (hsBilder.ContainsKey(zahl + 1))
                        {

                            
                            beidseitig = false;
                            // If the target is also queued and its BildNR_Zurück is set, the edge
                            // is drawn with arrows at both ends. A target that is not in Bildliste
                            // leaves the edge one-way.
                            for (int i2 = 0; i2 <= Bildliste.Count - 1; i2 = i2 + 1)
                            {
                                if ((zahl + 1) == ((Bild_Navigation)Bildliste[i2]).BildNR)
                                {
                                    k = (Bild_Navigation)Bildliste[i2];
                                    beidseitig = k.BildNR_Zurück;
                                    break;
                                }
                            }
                            if (!beidseitig)
                                txt = txt + GlobalFile.Number_2_AlphabetString(index) + " -> " + GlobalFile.Number_2_AlphabetString(zahl) + ";\r\n";
                            else
                                txt = txt + GlobalFile.Number_2_AlphabetString(index) + " -> " + GlobalFile.Number_2_AlphabetString(zahl)+"[dir=both];\r\n";

                        }
                        else
                        {
                            if(!fehler)
                            {
                                fehler = true;
                            }
                            // A target that is not present adds its picture number, with a
                            // trailing comma, to the unknown list. For example, targets 12 and 15
                            // give "12,15,". The edge then points to the orange UNKNOWHOLDER node.
                            txtUnbekannt = txtUnbekannt + (zahl + 1).ToString() + ",";
                            txt = txt + GlobalFile.Number_2_AlphabetString(index)+ " -> UNKNOWHOLDER;\r\n";

                        }
                    }
                }

                // Picture-in-picture jumps are always drawn as blue edges with arrows at both
                // ends. Their unknown targets get a dashed edge to the same placeholder.
                if (j.BildInBildSprung.Count > 0)
                {
                    // weit echter Sprung
                    for (int i = 0; i <= j.BildInBildSprung.Count - 1; i++)
                    {
                        int zahl2 = 0;
                        zahl2 = Conversions.ToInteger(j.BildInBildSprung.GetKey(i));


                        if (hsBilder.ContainsKey(zahl2 + 1))
                        {
                            string name2 = "";
                            name2 =  GlobalFile.Number_2_AlphabetString(zahl2);
                            txt = txt + GlobalFile.Number_2_AlphabetString(index) + " -> " + GlobalFile.Number_2_AlphabetString(zahl2) + "[dir=both, color=Blue];\r\n";
                        }
                        else
                        {
                            if (!fehler)
                            {
                                fehler = true;
                            }
                            txtUnbekannt = txtUnbekannt + (zahl2 + 1).ToString() + ",";

                            txt = txt + GlobalFile.Number_2_AlphabetString(index) + " -> UNKNOWHOLDER[dir=both, color=Blue, style=dashed];\r\n";
                        }
                    }
                }





            }
            txt = txt + "}";

            // The placeholder node is declared only when at least one unknown target was found,
            // and its label lists all the unknown numbers.
            if (fehler)
            {
                txt2 = txt2 + "UNKNOWHOLDER [label=\"" + GlobalFile.Language.GetString("*picture_Navigation_unknown") + ":" + txtUnbekannt + "\", color=orange, fontcolor=Black, fontsize=12, shape=box, style=filled]\r\n";
            }
            txt = txt2 + txt;

            // The .dot suffix is appended to a fresh temp file name, and both the input and the
            // output paths are quoted in the dot.exe arguments.
            string txtDatei = Path.GetTempFileName() + ".dot";
            System.IO.File.WriteAllText(txtDatei, txt);

            DateTime jetzt;
            string fileExe = Path.Combine(GlobalFile.AppPath, "Sonstiges_Setup", "dot.exe");

            string strCmdText;
            string fileOut = "";

            strCmdText = "";

            // Each enabled format overwrites fileOut and strCmdText, so only the last enabled
            // block takes effect.
            if (makePNG)
            {
                fileOut = Path.GetTempFileName() + ".png";
                strCmdText = @"""" + txtDatei + @"""" + txtHelp + " -Tpng" + " -o " + @"""" + fileOut + @"""";
            }
            if (makeEPS)
            {
                fileOut = Path.GetTempFileName() + ".eps";
                strCmdText = @"""" + txtDatei + @"""" + txtHelp + " -Teps" + " -o " + @"""" + fileOut + @"""";
            }

            if (makeSVG)
            {
                fileOut = Path.GetTempFileName() + ".svg";
                strCmdText = @"""" + txtDatei + @"""" + txtHelp + " -Tsvg" + " -o " + @"""" + fileOut + @"""";
            }
            if (makePDF)
            {
                fileOut = Path.GetTempFileName() + ".pdf";
                strCmdText = @"""" + txtDatei + @"""" + txtHelp + " -Tpdf" + " -o " + @"""" + fileOut + @"""";
            }
            
            System.Diagnostics.Process process = new System.Diagnostics.Process();
            process.StartInfo.FileName = fileExe;
            process.StartInfo.Arguments = strCmdText;
            process.StartInfo.WindowStyle = System.Diagnostics.ProcessWindowStyle.Hidden;

            try
            {
                process.Start();

                // Polls every millisecond and counts changes of the wall-clock second. After more
                // than 20 changes (about 20 seconds), dot.exe is killed and the method returns
                // without opening anything.
                int timeout = 0;
                jetzt = DateTime.Now;
                int sec = jetzt.Second;
                while (!process.HasExited)
                {
                    Thread.Sleep(1);
                    jetzt = DateTime.Now;
                    if (jetzt.Second != sec)
                    {
                        timeout = timeout + 1;
                        jetzt = DateTime.Now;
                        sec = jetzt.Second;
                        if (timeout > 20)
                        {
                            Interaction.MsgBox("Error Timeout in \r\n" + fileExe + "\r\n" + strCmdText);
                            try
                            {
                                process.Kill();
                            }
                            catch (Exception ex)
                            {
                                ProjectData.SetProjectError(ex);
                                Exception EX = ex;
                                ProjectData.ClearProjectError();
                            }
                            return;
                        }
                    }
                }

                // A PNG is shown in the preview dialog and deleted afterwards. Any other format is
                // handed to Explorer, which opens it with its associated program. A missing output
                // file is reported as a conversion error.
                if (File.Exists(fileOut))
                {
                    if (makePNG)
                    {
                        frmPicturePreview pv = frmPicturePreview.getInstance();
                        pv.ShowInTaskbar = true;
                        pv.Filename = fileOut;
                        pv.BringToFront();
                        pv.ShowDialog();
                        pv.Dispose();
                        pv = null;
                        if (File.Exists(fileOut))
                        {
                            try
                            {
                                File.Delete(fileOut);
                            }
                            catch (Exception ex)
                            {
                                ProjectData.SetProjectError(ex);
                                Exception EX = ex;
                                ProjectData.ClearProjectError();
                            }
                        }
                    }
                    else
                    {
                        Interaction.Shell("explorer.exe \"" + fileOut + "\"", AppWinStyle.NormalFocus, false, -1);
                    }
                }
                else
                {
                    Interaction.MsgBox("ERROR Converting " + txtDatei + " !", MsgBoxStyle.Critical);
                }

                // The temporary .dot input is removed once rendering has finished; failures to
                // delete it are ignored.
                if (File.Exists(txtDatei))
                {
                    try
                    {
                        File.Delete(txtDatei);
                    }
                    catch (Exception ex)
                    {
                        ProjectData.SetProjectError(ex);
                        Exception EX = ex;
                        ProjectData.ClearProjectError();
                    }
                }
            }
            catch (Exception ex)
            {
                ProjectData.SetProjectError(ex);
                Exception EX = ex;
                string messageString = EX.ToString();
                messageString = messageString;
                ProjectData.ClearProjectError();
            }





        }



       



        private void field_SelectAll_Click(object sender, EventArgs e)
        {
            if (currentPicture != null)
                currentPicture.SelectAllFields();
        }

        private void field_InvertSelection_Click(object sender, EventArgs e)
        {
            if (currentPicture != null)
                currentPicture.InvertSelection();
        }

        private void PictureNavigationToolStripMenuItem_MouseMove(object sender, MouseEventArgs e)
        {
            m_HelpTopicID = 1630;
        }

        private void AppearanceTreeviewToolStripMenuItem_MouseMove(object sender, MouseEventArgs e)
        {
            m_HelpTopicID = 8560;
        }

        /// <summary>
        /// Points the shared whitelist editor at the project's DotNet subfolder before showing it,
        /// restoring it first if it is minimized.
        /// </summary>
        public void FrmWhitelistToolStripMenuItem_Click(object sender, EventArgs e)
        {
            frmWhitelistEditor mf = frmWhitelistEditor.getInstance();
            mf.SetPath(Path.Combine(GlobalFile.glbProject.Path, "DotNet"));
            mf.ShowInTaskbar = true;
            if (mf.WindowState == FormWindowState.Minimized)
                mf.WindowState = FormWindowState.Normal;
            mf.Show();
            mf.BringToFront();
        }

      


        /// <summary>
        /// Copies the active picture's fields, then calls DuplicateMultiple with a count of 1.
        /// </summary>
        private void FrmFieldMoveDuplicateToolStripMenuItem_Click(object sender, EventArgs e)
        {
            if (currentPicture != null)
            {
                currentPicture.copyFields();
                currentPicture.DuplicateMultiple(1);
                

            }
        }

        private void FrmWhitelistToolStripMenuItem_MouseMove(object sender, MouseEventArgs e)
        {
            m_HelpTopicID = 20649;
        }

        /// <summary>
        /// Shows the picture's context menu with its right edge at the cursor (X minus the menu
        /// width). It then hides that menu and leaves only the ToolStripMenuItem3 drop-down open.
        /// </summary>
        private void Feld_Neu_Click(object sender, EventArgs e)
        {


            if (currentPicture != null)
            {
                ContextMenuStrip MyMenu = currentPicture.conPicture;
                Point MyPoint = new Point(System.Windows.Forms.Cursor.Position.X - currentPicture.conPicture.Width, System.Windows.Forms.Cursor.Position.Y);
                MyMenu.Show(MyPoint);

                currentPicture.conPicture.Visible = false;
                currentPicture.ToolStripMenuItem3.ShowDropDown();
            }
        }

        /// <summary>
        /// KanalNR is set to 0 before the cross-reference window is shown modelessly.
        /// </summary>
        private void CommunicationChannelQueryToolStripMenuItem_Click(object sender, EventArgs e)
        {
            frmKanal_Querverweis mf = new frmKanal_Querverweis();
            mf.KanalNR = 0;
            mf.Show();
        }

        private void Layer5ToolStripMenuItem_Click(object sender, EventArgs e)
        {

        }
    }
}
