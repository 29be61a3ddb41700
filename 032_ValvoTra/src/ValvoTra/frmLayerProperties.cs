/*
 * Shows the program's sixteen layers in a dockable grid with number, name and visibility columns,
 * and keeps that grid in step with the shared GlobalFile.Layers table and the main form.
 * getInstance hands out one instance at a time. On Load, if all sixteen layers exist, the grid
 * gets sixteen rows, restores its column widths and order from VSettings.xml and translates its
 * headers. loadLayers fills the rows and only then hooks CellValueChanged, so later edits flow
 * back as layer names or setLayer calls. Lists of Feld objects dropped onto a user layer row are
 * moved to that layer, and saveCellSettings writes the column layout back to the same file.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.Drawing;
using System.Windows.Forms;
using System.Xml;
using System.IO;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;

namespace ValvoTra
{
    public class frmLayerProperties : WeifenLuo.WinFormsUI.Docking.DockContent
    {
        /// <summary>
        /// Holds the one instance shared by getInstance and hasInstance; a disposed instance counts
        /// as absent in both.
        /// </summary>
        private static frmLayerProperties _runningInstance;

        #region " Windows-Form-Edition "

        /// <summary>
        /// Row highlight style that CellMouseEnter applies to every cell of the hovered row; it
        /// stays null until Load has found all sixteen layers.
        /// </summary>
        private System.Windows.Forms.DataGridViewCellStyle _MouseOverCellStyle;
        /// <summary>
        /// The setter wires the drag, hover, mouse-up and begin-edit handlers as soon as
        /// InitializeComponent assigns the grid. CellValueChanged is deliberately not among them:
        /// it is only attached in loadLayers, so values written while filling the grid are not
        /// echoed back to the main form.
        /// </summary>
        internal virtual System.Windows.Forms.DataGridView dgvLayers { get { return _dgvLayers; } set { _dgvLayers = value; if (_dgvLayers != null) { _dgvLayers.DragOver += new System.Windows.Forms.DragEventHandler(dgvLayers_DragOver); _dgvLayers.CellMouseLeave += new System.Windows.Forms.DataGridViewCellEventHandler(dgvPictures_CellMouseLeave); _dgvLayers.DragEnter += new System.Windows.Forms.DragEventHandler(dgvLayers_DragEnter); _dgvLayers.CellMouseEnter += new System.Windows.Forms.DataGridViewCellEventHandler(dgvPictures_CellMouseEnter); _dgvLayers.DragDrop += new System.Windows.Forms.DragEventHandler(dgvLayers_DragDrop); _dgvLayers.CellMouseUp += new System.Windows.Forms.DataGridViewCellMouseEventHandler(dgvLayers_CellMouseUp); _dgvLayers.CellBeginEdit += new System.Windows.Forms.DataGridViewCellCancelEventHandler(dgvLayers_CellBeginEdit); } } }
        private System.Windows.Forms.DataGridView _dgvLayers;

        /// <summary>
        /// Centred style given back to the visibility cells whenever the hover highlight is
        /// removed, so the checkboxes stay centred.
        /// </summary>
        private System.Windows.Forms.DataGridViewCellStyle _CheckBoxColumnStyle;
        internal virtual System.Windows.Forms.DataGridViewTextBoxColumn clmNr { get { return _clmNr; } set { _clmNr = value; } }
        private System.Windows.Forms.DataGridViewTextBoxColumn _clmNr;
        internal virtual System.Windows.Forms.DataGridViewTextBoxColumn clmName { get { return _clmName; } set { _clmName = value; } }
        private System.Windows.Forms.DataGridViewTextBoxColumn _clmName;
        internal virtual System.Windows.Forms.DataGridViewCheckBoxColumn clmVisible { get { return _clmVisible; } set { _clmVisible = value; } }
        private System.Windows.Forms.DataGridViewCheckBoxColumn _clmVisible;
        #endregion

        #region Events
        /// <summary>
        /// Private so that instances are only created through getInstance. The tab text and icon
        /// are set after InitializeComponent, which means the grid already exists when they are
        /// applied.
        /// </summary>
        private frmLayerProperties()
        {
            this.FormClosing += new System.Windows.Forms.FormClosingEventHandler(this.frmLayerProperties_FormClosing);
            this.KeyUp += new System.Windows.Forms.KeyEventHandler(this.frmLayerProperties_KeyUp);
            this.Load += new System.EventHandler(this.frmLayerProperties_Load);

            //Dieser Aufruf ist für den Designer erforderlich.
            InitializeComponent();
            // The string is a language key beginning with "*", the same form the column header
            // texts use before Load translates them.
            TabText = GlobalFile.Language.GetString("*frmLayerProperties");
            this.Icon = System.Drawing.Icon.FromHandle(global::ValvoTra.My.Resources.Resources._16x16_Layer.GetHicon());

        }
        #endregion 

        /// <summary>
        /// Creates a new form when none exists or the last one was disposed; otherwise it returns
        /// the same object every time, so callers share its grid state.
        /// </summary>
        public static frmLayerProperties getInstance()
        {
            if (_runningInstance == null || _runningInstance.IsDisposed)
            {
                _runningInstance = new frmLayerProperties();
            }
            return _runningInstance;
        }

        /// <summary>
        /// The column Name values set here ("clmNr", "clmName", "clmVisible") are what the handlers
        /// use to look columns up and what the settings file uses as element names, so renaming a
        /// column breaks both. The header texts are language keys that Load replaces with
        /// translated text.
        /// </summary>
        private void InitializeComponent()
        {
            var dataGridViewCellStyle2 = new System.Windows.Forms.DataGridViewCellStyle();
            dgvLayers = new System.Windows.Forms.DataGridView();
            clmNr = new System.Windows.Forms.DataGridViewTextBoxColumn();
            clmName = new System.Windows.Forms.DataGridViewTextBoxColumn();
            clmVisible = new System.Windows.Forms.DataGridViewCheckBoxColumn();
            ((System.ComponentModel.ISupportInitialize)(this.dgvLayers)).BeginInit();
            this.SuspendLayout();
            // 
            // dgvLayers
            // 
            dgvLayers.AllowDrop = true;
            dgvLayers.AllowUserToAddRows = false;
            dgvLayers.AllowUserToDeleteRows = false;
            dgvLayers.AllowUserToOrderColumns = true;
            dgvLayers.AllowUserToResizeRows = false;
            this.dgvLayers.BackgroundColor = System.Drawing.Color.FromArgb(((int)(((byte)(222)))), ((int)(((byte)(222)))), ((int)(((byte)(222)))));
            dgvLayers.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize;
            dgvLayers.Columns.AddRange(new System.Windows.Forms.DataGridViewColumn[] {
            clmNr,
            clmName,
            clmVisible});
            dataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft;
            dataGridViewCellStyle2.BackColor = System.Drawing.SystemColors.Window;
            dataGridViewCellStyle2.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            dataGridViewCellStyle2.ForeColor = System.Drawing.SystemColors.ControlText;
            dataGridViewCellStyle2.SelectionBackColor = System.Drawing.Color.FromArgb(((int)(((byte)(0)))), ((int)(((byte)(114)))), ((int)(((byte)(188)))));
            dataGridViewCellStyle2.SelectionForeColor = System.Drawing.SystemColors.HighlightText;
            dataGridViewCellStyle2.WrapMode = System.Windows.Forms.DataGridViewTriState.False;
            dgvLayers.DefaultCellStyle = dataGridViewCellStyle2;
            dgvLayers.Dock = System.Windows.Forms.DockStyle.Fill;
            dgvLayers.Location = new System.Drawing.Point(0, 0);
            dgvLayers.MultiSelect = false;
            dgvLayers.Name = "dgvLayers";
            dgvLayers.RowHeadersVisible = false;
            dgvLayers.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.DisableResizing;
            dgvLayers.RowTemplate.Height = 18;
            dgvLayers.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect;
            dgvLayers.Size = new System.Drawing.Size(228, 192);
            dgvLayers.TabIndex = 0;
            // 
            // clmNr
            // 
            clmNr.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill;
            clmNr.FillWeight = 29.98966F;
            clmNr.HeaderText = "*dgvHeader_Nr";
            clmNr.Name = "clmNr";
            clmNr.ReadOnly = true;
            // 
            // clmName
            // 
            clmName.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill;
            clmName.FillWeight = 186.1139F;
            clmName.HeaderText = "*dgvHeader_Name";
            clmName.Name = "clmName";
            // 
            // clmVisible
            // 
            clmVisible.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill;
            clmVisible.FillWeight = 63.97802F;
            clmVisible.HeaderText = "*dgvHeader_Visible";
            clmVisible.Name = "clmVisible";
            // 
            // frmLayerProperties
            // 
            this.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(222)))), ((int)(((byte)(222)))), ((int)(((byte)(222)))));
            this.ClientSize = new System.Drawing.Size(228, 192);
            this.Controls.Add(this.dgvLayers);
            this.DockAreas = ((WeifenLuo.WinFormsUI.Docking.DockAreas)(((((WeifenLuo.WinFormsUI.Docking.DockAreas.Float | WeifenLuo.WinFormsUI.Docking.DockAreas.DockLeft) 
            | WeifenLuo.WinFormsUI.Docking.DockAreas.DockRight) 
            | WeifenLuo.WinFormsUI.Docking.DockAreas.DockTop) 
            | WeifenLuo.WinFormsUI.Docking.DockAreas.DockBottom)));
            this.KeyPreview = true;
            this.Name = "frmLayerProperties";
            this.ShowInTaskbar = false;
            ((System.ComponentModel.ISupportInitialize)(this.dgvLayers)).EndInit();
            this.ResumeLayout(false);

        }

        /// <summary>
        /// Clears the main menu's check mark that Load sets, so the menu item reflects whether the
        /// window is open.
        /// </summary>
        private void frmLayerProperties_FormClosing(object sender, System.Windows.Forms.FormClosingEventArgs e)
        {
            // Flag für Menü entfernen
            GlobalFile.frmMain0.LayereigenschaftenToolStripMenuItem.Checked = false;
        }

        /// <summary>
        /// KeyPreview is set in InitializeComponent, so F1 reaches this handler even while the grid
        /// has focus.
        /// </summary>
        private void frmLayerProperties_KeyUp(object sender, System.Windows.Forms.KeyEventArgs e)
        {
            switch (e.KeyCode)
            {
                // F1 - Hilfe
                case Keys.F1:
                    // Opens the help topic with the given id for this window.
                    GlobalFile.CallHelp(this, 1910);
                    break;
            }
        }

        /// <summary>
        /// All grid setup depends on checkLayers. If any of the sixteen layers is missing, the grid
        /// keeps zero rows and the styles stay null, yet the menu item is still checked at the end.
        /// </summary>
        private void frmLayerProperties_Load(object sender, EventArgs e)
        {
            // Layer für DatagridView einrichten
            if (checkLayers() == true)
            {
                // Fixed at sixteen rows, one per layer index 0 to 15, matching the range checked
                // by checkLayers.
                dgvLayers.RowCount = 16;

                // The extra semicolon after the colour is an empty statement and has no effect.
                _MouseOverCellStyle = new DataGridViewCellStyle();
                _MouseOverCellStyle.BackColor = Color.FromArgb(255, 123, 180, 217); ;

                _CheckBoxColumnStyle = new DataGridViewCellStyle();
                _CheckBoxColumnStyle.Alignment = DataGridViewContentAlignment.MiddleCenter;

                // Runs before the headers are translated. It only touches FillWeight and
                // DisplayIndex, so the header text does not matter here.
                loadCellSettings();

                // Each header still holds its language key, for example "*dgvHeader_Name", and
                // that key is looked up and replaced with the translated text.
                int i;
                // Informationsfenster - Spaltenüberschriften übersetzen
                var loopTo = dgvLayers.ColumnCount - 1;
                for (i = 0; i <= loopTo; i++)
                    dgvLayers.Columns[i].HeaderCell.Value = GlobalFile.Language.GetString(Conversions.ToString(dgvLayers.Columns[i].HeaderCell.Value));
            }

            GlobalFile.frmMain0.LayereigenschaftenToolStripMenuItem.Checked = true;
        }

        /// <summary>
        /// Lets other code change a layer's visibility checkbox from outside the grid. Once
        /// loadLayers has attached CellValueChanged, a changed value triggers that handler, which
        /// calls frmMain0.setLayer. Any exception is both logged and shown to the user.
        /// </summary>
        public void setVisible(int layerNr, bool visible)
        {
            try
            {
                // Looks the column up by name, so the lookup still works after the user has
                // reordered the columns.
                int column = dgvLayers.Columns["clmVisible"].Index;

                // Layer numbers outside 0 to RowCount-1 are ignored without any message; before
                // the grid has rows, every call is ignored.
                // Mono meldet CellValueChanged auch für den gleichen Wert: nur ein neuer Wert wird gesetzt.
                if (layerNr >= 0 && layerNr <= dgvLayers.RowCount - 1 && !Equals(dgvLayers[column, layerNr].Value, visible))
                {
                    // Writing here raises CellValueChanged. The equality check above stops a call
                    // that repeats the current value from triggering another setLayer.
                    dgvLayers[column, layerNr].Value = visible;
                }

            }
            catch (Exception ex)
            {
                GlobalFile.WriteToErrorLog(ex.ToString());
                Interaction.MsgBox(ex.ToString(), MsgBoxStyle.OkOnly);
            }
        }

        /// <summary>
        /// Returns true only if all of GlobalFile.Layers[0] through [15] are non-null, and stops at
        /// the first missing one.
        /// </summary>
        private Boolean checkLayers()
        {
            int i = 0;
            do 
            {
                if (GlobalFile.Layers[i] == null)
                {
                    return false;
                }

                i = i + 1;
            } while (i <= 15);

            return true;
        }

        /// <summary>
        /// Copies the number, name and visibility of each layer into its row. Null layers are
        /// skipped and keep whatever their cells already showed. With zero rows the loop does
        /// nothing, but the handler is still attached.
        /// </summary>
        public void loadLayers()
        {
            //make controls in rightpanel readable
            int iNr = dgvLayers.Columns["clmNr"].Index;
            int iName = dgvLayers.Columns["clmName"].Index;
            int iVisible = dgvLayers.Columns["clmVisible"].Index;

            int i;

            var loopTo = dgvLayers.RowCount - 1;
            // Row index equals layer index, which is the same mapping CellValueChanged and
            // DragDrop rely on.
            for (i = 0; i <= loopTo; i++)
            {
                if (GlobalFile.Layers[i] != null)
                {
                    dgvLayers[iNr, i].Value = GlobalFile.Layers[i].LayerNr.ToString();
                    dgvLayers[iName, i].Value = GlobalFile.Layers[i].LayerName;
                    dgvLayers[iVisible, i].Value = GlobalFile.Layers[i].isVisible;
                }
            }
            //Reattach Eventhandler
            this.dgvLayers.CellValueChanged += new System.Windows.Forms.DataGridViewCellEventHandler(this.dgvLayers_CellValueChanged);
        }

        /// <summary>
        /// Before a cell enters edit mode, the hover highlight is removed from its row. The
        /// visibility cell gets the centred style back and every other cell gets the grid default.
        /// </summary>
        private void dgvLayers_CellBeginEdit(object sender, DataGridViewCellCancelEventArgs e)
        {
            // A negative index means a header cell, which has no row to restyle.
            if ((e.RowIndex > -1) & (e.ColumnIndex > -1))
            {
                foreach (DataGridViewCell cell in ((DataGridView)sender).Rows[e.RowIndex].Cells)
                {
                        //Bei Checkbox-Spalte
                        if (cell.ColumnIndex == dgvLayers.Columns["clmVisible"].Index)
                        {
                            cell.Style = _CheckBoxColumnStyle;
                        }
                        else
                        {
                            cell.Style = ((DataGridView)sender).DefaultCellStyle;
                        }
                }
            }
        }

        /// <summary>
        /// Paints every cell of the row under the mouse with the highlight style. Header cells,
        /// with index -1, are ignored.
        /// </summary>
        private void dgvPictures_CellMouseEnter(object sender, DataGridViewCellEventArgs e)
        {
            if ((e.RowIndex > -1) & (e.ColumnIndex > -1))
            {
                foreach (DataGridViewCell cell in ((DataGridView)sender).Rows[e.RowIndex].Cells)
                    cell.Style = _MouseOverCellStyle;
            }
        }

        /// <summary>
        /// Reverses CellMouseEnter using the same per-column choice as CellBeginEdit, so the
        /// visibility checkboxes stay centred after the highlight goes.
        /// </summary>
        private void dgvPictures_CellMouseLeave(object sender, DataGridViewCellEventArgs e)
        {
            if ((e.RowIndex > -1) & (e.ColumnIndex > -1))
            {
                foreach (DataGridViewCell cell in ((DataGridView)sender).Rows[e.RowIndex].Cells)
                {
                    //Bei Checkbox-Spalte
                    if (cell.ColumnIndex == dgvLayers.Columns["clmVisible"].Index)
                    {
                        cell.Style = _CheckBoxColumnStyle;
                    }
                    else
                    {
                        cell.Style = ((DataGridView)sender).DefaultCellStyle;
                    }
                }
            }
        }

        /// <summary>
        /// Pushes grid edits back to the program. A visibility change calls frmMain0.setLayer with
        /// the row as the layer number, and a name change is written into GlobalFile.Layers. Errors
        /// are shown in a message box but not logged.
        /// </summary>
        private void dgvLayers_CellValueChanged(object sender, DataGridViewCellEventArgs e)
        {
            try
            {
                // Ignores header or out-of-range rows. Because & is not short-circuit, both
                // comparisons are always evaluated.
                if (e.RowIndex >= 0 & e.RowIndex <= this.dgvLayers.RowCount - 1)
                {
                    // Kondition für Checkkästchen 
                    if (e.ColumnIndex == dgvLayers.Columns["clmVisible"].Index)
                    {
                        // Conversions.ToBoolean turns the checkbox cell's object value into the
                        // bool that setLayer receives.
                        GlobalFile.frmMain0.setLayer(e.RowIndex, Conversions.ToBoolean(dgvLayers[e.ColumnIndex, e.RowIndex].Value));
                    }
                    // Kondition für Namen
                    else if (e.ColumnIndex == dgvLayers.Columns["clmName"].Index)
                    {
                        // When the compare result is null, the layer name is set to String.Empty;
                        // otherwise the cell value is converted to a string and stored as the
                        // name.
                        if (Operators.CompareObjectEqual(GlobalFile.Layers[e.RowIndex].LayerName, dgvLayers[e.ColumnIndex, e.RowIndex].Value, false) != null)
                            GlobalFile.Layers[e.RowIndex].LayerName = Conversions.ToString(dgvLayers[e.ColumnIndex, e.RowIndex].Value);
                        else
                            GlobalFile.Layers[e.RowIndex].LayerName = String.Empty;
                    }
                }
            }
            catch (Exception ex)
            {
                Interaction.MsgBox(ex.ToString(), MsgBoxStyle.OkOnly);
            }
        }

        /// <summary>
        /// A checkbox click otherwise stays as a pending edit until the cell loses focus. Marking
        /// the cell dirty, ending the edit and committing it makes the new value land in the cell
        /// at once, so CellValueChanged fires and forwards it to the main form.
        /// </summary>
        private void dgvLayers_CellMouseUp(object sender, DataGridViewCellMouseEventArgs e)
        {
            // Fixes Problem im DataGridView, dass CheckBox erst nach zweimaligem Drücken war
            if (e.ColumnIndex == dgvLayers.Columns["clmVisible"].Index)
            {
                // Flags the current cell as changed so that the following EndEdit and CommitEdit
                // have a value to commit.
                dgvLayers.NotifyCurrentCellDirty(true);
                //** Hier den aktuell geänderten Wert in das Layout auf der
                //   Hauptform übertragen indem ein CellUpdated-Event gefeuert
                //   wird und dort dann die Prozedur zum Aktualisieren des
                //   Layouts auf der Hauptform aufgerufen wird.
                dgvLayers.EndEdit();
                dgvLayers.CommitEdit(DataGridViewDataErrorContexts.Commit);
            }
        }

        /// <summary>
        /// Reports whether a live instance exists without creating one, unlike getInstance.
        /// </summary>
        public static bool hasInstance
        {
            get
            {
                if ((_runningInstance == null) || (_runningInstance.IsDisposed))
                {
                    return false;
                }
                else { return true; }
            }
        }

        #region "###               D R A G & D R O P                   ###"

        /// <summary>
        /// Accepts only a List&lt;Feld&gt; payload. The row under the cursor becomes the new Layer
        /// of every field in the list, but only for rows 1 to 10; any other row, or a drop outside
        /// the cells, leaves the fields unchanged.
        /// </summary>
        private void dgvLayers_DragDrop(object sender, DragEventArgs e)
        {
            //Make sure what we are about to drop is of the correct type
            if (e.Data.GetDataPresent(typeof(List<Feld>)) == true)
            {
                //Move the dropped fields to the layer under the cursor
                Point p = this.PointToClient(Cursor.Position);
                // The point is converted against the form. Because the grid is docked to fill the
                // form at 0,0, the form coordinates match grid coordinates.
                DataGridView.HitTestInfo info = dgvLayers.HitTest(p.X, p.Y);
                if (info != DataGridView.HitTestInfo.Nowhere)
                {
                    if (info.RowIndex >= 1 && info.RowIndex <= 10) //Moving is only valid in the User-Layers
                    {
                        // The properties grid is refreshed after each field, so an open property
                        // view shows the new layer number.
                        foreach (Feld feld in (List<Feld>)e.Data.GetData(typeof(List<Feld>)))
                        {
                            feld.Layer = info.RowIndex;
                            if (GlobalFile.frmProperties0 != null)
                            { 
                                GlobalFile.frmProperties0.PropertyGrid.Refresh();
                            } 
                        }
                        // The message reports the count and the target row. For example, three
                        // fields dropped on row 4 give "3", the translated "fields moved" text,
                        // then "4"; an empty list returns without a message.
                        int anzahl = ((List<Feld>)(e.Data.GetData(typeof(List<Feld>)))).Count;
                        switch (anzahl)
                        {
                            case 0:
                                //Keine Felder verschoben
                                return;
                            case 1:
                                Interaction.MsgBox(anzahl + " " + GlobalFile.Language.GetString("*frmLayerProperties_onefieldMoved") + " " + info.RowIndex, MsgBoxStyle.Information);
                                return;
                            default:
                                Interaction.MsgBox(anzahl + " " + GlobalFile.Language.GetString("*frmLayerProperties_fieldsMoved") + " " + info.RowIndex, MsgBoxStyle.Information);
                                return;
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Sets the initial drag effect. Only a List&lt;Feld&gt; is offered a drop, and any other
        /// data shows the no-drop cursor.
        /// </summary>
        private void dgvLayers_DragEnter(object sender, DragEventArgs e)
        {
            if (e.Data.GetDataPresent(typeof(System.Collections.Generic.List<Feld>)) == true)
            {
                e.Effect = DragDropEffects.All;
            }
            else
            {
                e.Effect = DragDropEffects.None;
            }
        }

        /// <summary>
        /// Moves the current cell to the cell under the cursor as a visual target, and marks row 0
        /// as a no-drop row. Positions outside any cell keep the effect set by DragEnter or the
        /// previous DragOver.
        /// </summary>
        private void dgvLayers_DragOver(object sender, DragEventArgs e)
        {
            Point p = this.PointToClient(Cursor.Position);
            DataGridView.HitTestInfo info = dgvLayers.HitTest(p.X, p.Y);
            // The non-short-circuit & evaluates all three tests; a negative index means a header
            // or an empty area.
            if ((info != DataGridView.HitTestInfo.Nowhere) & (info.RowIndex > -1) & (info.ColumnIndex > -1))
            {
                dgvLayers.CurrentCell = dgvLayers[info.ColumnIndex, info.RowIndex];
                if (info.RowIndex > 0) //Moving is only valid in the User-Layers
                {
                    e.Effect = DragDropEffects.All;
                }
                else
                {
                    e.Effect = DragDropEffects.None;
                }
            }
        }

        #endregion
        /// <summary>
        /// Writes each column's pixel Width and DisplayIndex under
        /// ValvoTra_Settings/LayerProperty_Settings/&lt;column name&gt; in VSettings.xml. Other
        /// content of an existing file is kept, and only the LayerProperty_Settings section is
        /// rebuilt. Access errors and other errors are logged and reported with different
        /// translated messages.
        /// </summary>
        public void saveCellSettings()
        {
            //Sicherungsdatei festlegen
            string sSettingsfile;
            // Both branches build the same file path, with or without a trailing separator on
            // SysPath; loadCellSettings must use the same file name.
            if (GlobalFile.SysPath.EndsWith(System.IO.Path.DirectorySeparatorChar.ToString()) == true) 
            {
                sSettingsfile = GlobalFile.SysPath + "VSettings.xml";
            }
            else
            {
                sSettingsfile = GlobalFile.SysPath + @"\" + "VSettings.xml";
            }

            try
            {
                XmlDocument XmlSettings = new XmlDocument();
                // With no resolver set, loading the document does not fetch external resources
                // such as DTDs.
                XmlSettings.XmlResolver = null;
                XmlNode newXmlNode;
                XmlNode newRootNode = null;

                if (System.IO.File.Exists(sSettingsfile))
                {
                    XmlSettings.Load(sSettingsfile);

                    //Wurzelknoten finden
                    newXmlNode = XmlSettings["ValvoTra_Settings"];
                    // When the file exists but has no ValvoTra_Settings root, newRootNode stays
                    // null and the AppendChild below throws; the general catch then logs it and
                    // shows the unknown-error message.
                    if (newXmlNode != null)
                    {
                        //gibt es den Wurzelknoten für LayerProperty-Settings
                        newRootNode = newXmlNode["LayerProperty_Settings"];
                        if (newRootNode != null)
                        {
                            // Clears the old column entries so that saving twice does not leave
                            // duplicate column elements.
                            newRootNode.RemoveAll();
                        }
                        else
                        {
                            newRootNode = newXmlNode.AppendChild(XmlSettings.CreateElement("LayerProperty_Settings"));
                        }
                    }

                }
                else
                {
                    //Wurzelknoten finden
                    XmlNode newRoot = XmlSettings.AppendChild(XmlSettings.CreateElement("ValvoTra_Settings"));
                    //Wurzelknoten für LayerProperty-Settings anlegen
                    newRootNode = newRoot.AppendChild(XmlSettings.CreateElement("LayerProperty_Settings"));
                }

                // Jede Spalte einzeln betrachten
                foreach (DataGridViewColumn loopVariablecolumn in dgvLayers.Columns)
                {
                    //Neuen Wurzelknoten für Spaltenname erzeugen
                    newXmlNode = newRootNode.AppendChild(XmlSettings.CreateElement(loopVariablecolumn.Name));

                    //neuen Knoten für das zu speichernde Subattribut z.B. Width anlegen
                    //Subattribut muss mit dem gleichen Name wie in loadCellSettings erzeugt werden
                    XmlNode newChild = newXmlNode.AppendChild(XmlSettings.CreateElement("Width"));
                    //Wert für Subattribut festlegen
                    newChild.InnerText = loopVariablecolumn.Width.ToString();

                    // DisplayIndex is stored rather than Index, so the user's column order is what
                    // gets restored.
                    newChild = newXmlNode.AppendChild(XmlSettings.CreateElement("Index"));
                    newChild.InnerText = loopVariablecolumn.DisplayIndex.ToString();
                }

                //Knoten schreiben
                XmlSettings.Save(sSettingsfile);
            }
            catch (UnauthorizedAccessException ex)
            {
                GlobalFile.WriteToErrorLog(ex.ToString());
                Interaction.MsgBox(GlobalFile.Language.GetString("*AccessErrorSettings"), MsgBoxStyle.Exclamation);

            }
            catch (Exception ex)
            {
                GlobalFile.WriteToErrorLog(ex.ToString());
                Interaction.MsgBox(GlobalFile.Language.GetString("*UnknownErrorSettings"), MsgBoxStyle.Exclamation);
            }
        }
        
        /// <summary>
        /// Reads back what saveCellSettings wrote. If the file, root or section is missing, nothing
        /// changes. Columns without an entry keep their designer values, and errors are only
        /// logged, never shown.
        /// </summary>
        public void loadCellSettings()
        {
            //Sicherungsdatei festlegen
            string sSettingsfile;
            // Must produce the same path as saveCellSettings, or saved settings would not be
            // found.
            if (GlobalFile.SysPath.EndsWith(System.IO.Path.DirectorySeparatorChar.ToString()) == true)
            {
                sSettingsfile = GlobalFile.SysPath + "VSettings.xml";
            }
            else
            {
                sSettingsfile = GlobalFile.SysPath + @"\" + "VSettings.xml";
            }
            try
            {
                //kontrollieren obSicherungsdatei vorhanden ist
                if (System.IO.File.Exists(sSettingsfile) == true)
                {
                    XmlDocument XmlSettings = new XmlDocument();
                    XmlSettings.XmlResolver = null;
                    XmlSettings.Load(sSettingsfile);

                    //aktuellen Wurzelknoten deklarieren
                    XmlNode newXmlNode = XmlSettings["ValvoTra_Settings"];
                    //Aktualisiert Spaltenbreite und anzeigeposition aus der Datei

                    if (newXmlNode != null)
                    {
                        if (newXmlNode["LayerProperty_Settings"] != null)
                        {
                            XmlNode newRootNode = newXmlNode["LayerProperty_Settings"];

                            // Jede Spalte einzeln betrachten
                            foreach (DataGridViewColumn column in dgvLayers.Columns)
                            {
                                // Entries are matched by column Name, so an element for a column
                                // that no longer exists is simply never read.
                                XmlNode setColumn = newRootNode[column.Name];
                                if (setColumn != null)
                                {
                                    // falls Einstellungen für die aktuelle Spalte existiert
                                    if (setColumn["Width"] != null)
                                    {
                                        //aktualisiert die Breite
                                        column.FillWeight = (float)Conversion.Val(setColumn["Width"].InnerText);
                                    }
                                    // The saved pixel width was used as FillWeight just above.
                                    // Since every column uses Fill mode, only the ratios matter:
                                    // widths of 30, 180 and 60 give the same split as those
                                    // weights would. The index text is parsed with Val and rounded
                                    // to an int.
                                    if (setColumn["Index"] != null)
                                    {
                                        //Aktualisert die Anzeigeeposition
                                        column.DisplayIndex = (int)Math.Round(Conversion.Val(setColumn["Index"].InnerText));
                                    }
                                }
                            }
                        }
                    }
                }
            }
            catch (UnauthorizedAccessException ex)
            {
                GlobalFile.WriteToErrorLog(ex.ToString());
            }
            catch (Exception ex)
            {
                GlobalFile.WriteToErrorLog(ex.ToString());
            }
        }
    }
}
