/*
 * Shows a modal dialog that lists the .prj project files of one folder in a grid and lets the user
 * pick a project, type a new name, or pick only a folder. The DialogMode passed to the constructor
 * decides the title, the starting folder taken from GlobalFile, whether a name box or a multi-row
 * selection is used, and which GlobalFile path is updated when the user browses. Folder changes
 * from the browse button, the path label or the home button all go through the FilePath setter,
 * which refills the grid. Selecting a row sets FileName and FullName. The caller reads FileName,
 * FilePath and FullName after the dialog closes. A filter box hides the rows whose names do not
 * match.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.IO;
using System.Windows.Forms;
using ValvoTra.My.Resources;
using System.ComponentModel;

namespace ValvoTra
{
    /// <summary>
    /// Dialog form built around one DialogMode given at construction. Its result is left in
    /// FileName, FilePath and FullName, which stay readable after Close.
    /// </summary>
    public class frmProjektDialog : Form
    {
        private IContainer components;
        internal Button Button3;
        internal FolderBrowserDialog FolderBrowserDialog1;
        internal Label Label1;
        internal Button Button4;
        internal Button btnCancel;
        internal Button btnOK;
        internal GroupBox grpCurrentDirectory;
        internal GroupBox grpProjects;
        internal ToolTip btnToolTip;
        internal DataGridView dgvProjects;
        internal DataGridViewTextBoxColumn DataGridViewTextBoxColumn1;
        internal DataGridViewTextBoxColumn DataGridViewTextBoxColumn2;
        internal DataGridViewTextBoxColumn clmName;
        internal DataGridViewTextBoxColumn clmDate;
        internal FilterTextBox txtFilter;
        internal Button btnShowDirectory;

        /// <summary>
        /// Set once in the constructor. Later handlers read it to choose the GlobalFile path to
        /// remember, the F1 help topic, the focus target and what OK does.
        /// </summary>
        private DialogMode m_mode;

        public DialogMode dialogMode
        {
            get { return m_mode; }
            set { m_mode = value; }
        }
        /// <summary>
        /// Folder whose projects are listed. It is also shown in Label1 and used as the base of
        /// every FullName built here.
        /// </summary>
        private string m_Path;
        /// <summary>
        /// Project name, usually without extension after a row is picked. Delete and Export start
        /// it with ".Prj" appended. In Save As it holds the trimmed text of the name box.
        /// </summary>
        private string m_Filename;
        /// <summary>
        /// Folder plus file name of the chosen project. In ExportProjectsAndDelete it instead holds
        /// the selected names, each followed by a line break.
        /// </summary>
        private string m_FullName;
        /// <summary>
        /// Passed to the folder browser's ShowNewFolderButton in ChangeFolder. Save As and
        /// ImportProject set it to true.
        /// </summary>
        private bool m_canCreateNewFolder;

        /// <summary>
        /// Disposing components also releases the ToolTip, which was created with that container.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing && components != null)
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        /// <summary>
        /// Designer layout. Texts that start with "*" are language keys that frmProjektDialog_Load
        /// later replaces through GlobalFile.Language. The grid's CurrentCellChanged and
        /// CellMouseDoubleClick handlers are also attached here.
        /// </summary>
        private void InitializeComponent()
        {
            components = new System.ComponentModel.Container();
            var resources = new ComponentResourceManager(typeof(frmProjektDialog));
            Button3 = new Button();
            FolderBrowserDialog1 = new FolderBrowserDialog();
            Label1 = new Label();
            Button4 = new Button();
            btnCancel = new Button();
            btnOK = new Button();
            grpCurrentDirectory = new GroupBox();
            grpProjects = new GroupBox();
            dgvProjects = new DataGridView();
            btnToolTip = new ToolTip(components);
            btnShowDirectory = new Button();
            DataGridViewTextBoxColumn1 = new DataGridViewTextBoxColumn();
            DataGridViewTextBoxColumn2 = new DataGridViewTextBoxColumn();
            txtFilter = new FilterTextBox();
            clmName = new DataGridViewTextBoxColumn();
            clmDate = new DataGridViewTextBoxColumn();
            grpCurrentDirectory.SuspendLayout();
            grpProjects.SuspendLayout();
            ((ISupportInitialize)dgvProjects).BeginInit();
            SuspendLayout();
            // 
            // Button3
            // 
            Button3.Anchor = AnchorStyles.Top | AnchorStyles.Right;
            Button3.BackgroundImage = Resources._16x16_Projekt_Öffnen;
            Button3.BackgroundImageLayout = ImageLayout.Center;
            Button3.Location = new Point(368, 13);
            Button3.Name = "Button3";
            Button3.Size = new Size(29, 29);
            Button3.TabIndex = 3;
            Button3.UseVisualStyleBackColor = true;
            Button3.Click += Button3_Click;
            // 
            // FolderBrowserDialog1
            // 
            FolderBrowserDialog1.ShowNewFolderButton = false;
            // 
            // Label1
            // 
            Label1.Anchor = AnchorStyles.Top | AnchorStyles.Left | AnchorStyles.Right;
            Label1.BorderStyle = BorderStyle.Fixed3D;
            Label1.Location = new Point(9, 17);
            Label1.Name = "Label1";
            Label1.Size = new Size(353, 20);
            Label1.TabIndex = 4;
            Label1.TextAlign = ContentAlignment.MiddleLeft;
            Label1.Click += Label1_Click;
            // 
            // Button4
            // 
            Button4.Anchor = AnchorStyles.Top | AnchorStyles.Right;
            Button4.BackgroundImage = Resources.folder_home;
            Button4.BackgroundImageLayout = ImageLayout.Stretch;
            Button4.Location = new Point(403, 13);
            Button4.Name = "Button4";
            Button4.Size = new Size(29, 29);
            Button4.TabIndex = 5;
            Button4.UseVisualStyleBackColor = true;
            Button4.Click += Button4_Click;
            // 
            // btnCancel
            // 
            btnCancel.Anchor = AnchorStyles.Bottom | AnchorStyles.Right;
            btnCancel.DialogResult = DialogResult.Cancel;
            btnCancel.Image = Resources.btnCancel_24;
            btnCancel.Location = new Point(328, 366);
            btnCancel.Name = "btnCancel";
            btnCancel.Size = new Size(108, 29);
            btnCancel.TabIndex = 7;
            btnCancel.Text = "*btnCancel";
            btnCancel.TextAlign = ContentAlignment.MiddleRight;
            btnCancel.TextImageRelation = TextImageRelation.ImageBeforeText;
            btnCancel.UseVisualStyleBackColor = true;
            btnCancel.Click += btnCancel_Click;
            // 
            // btnOK
            // 
            btnOK.Anchor = AnchorStyles.Bottom | AnchorStyles.Right;
            btnOK.DialogResult = DialogResult.OK;
            btnOK.Enabled = false;
            btnOK.Image = Resources.btnOK_24;
            btnOK.Location = new Point(214, 366);
            btnOK.Name = "btnOK";
            btnOK.Size = new Size(108, 29);
            btnOK.TabIndex = 6;
            btnOK.Text = "*btnOK";
            btnOK.TextAlign = ContentAlignment.MiddleRight;
            btnOK.TextImageRelation = TextImageRelation.ImageBeforeText;
            btnOK.UseVisualStyleBackColor = true;
            btnOK.Click += btnOK_Click;
            // 
            // grpCurrentDirectory
            // 
            grpCurrentDirectory.Anchor = AnchorStyles.Top | AnchorStyles.Left | AnchorStyles.Right;
            grpCurrentDirectory.Controls.Add(Label1);
            grpCurrentDirectory.Controls.Add(Button4);
            grpCurrentDirectory.Controls.Add(Button3);
            grpCurrentDirectory.Location = new Point(4, 4);
            grpCurrentDirectory.Name = "grpCurrentDirectory";
            grpCurrentDirectory.Size = new Size(438, 48);
            grpCurrentDirectory.TabIndex = 8;
            grpCurrentDirectory.TabStop = false;
            grpCurrentDirectory.Text = "*frmProjektDialog_grpCurrentDirectory";
            // 
            // grpProjects
            // 
            grpProjects.Anchor = AnchorStyles.Top | AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right;
            grpProjects.Controls.Add(txtFilter);
            grpProjects.Controls.Add(dgvProjects);
            grpProjects.Location = new Point(4, 58);
            grpProjects.Name = "grpProjects";
            grpProjects.Size = new Size(438, 302);
            grpProjects.TabIndex = 9;
            grpProjects.TabStop = false;
            grpProjects.Text = "*frmProjektDialog_grpProjects";
            // 
            // dgvProjects
            // 
            dgvProjects.AllowUserToAddRows = false;
            dgvProjects.AllowUserToDeleteRows = false;
            dgvProjects.AllowUserToResizeColumns = false;
            dgvProjects.AllowUserToResizeRows = false;
            dgvProjects.Anchor = AnchorStyles.Top | AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right;
            dgvProjects.CellBorderStyle = DataGridViewCellBorderStyle.None;
            dgvProjects.ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.AutoSize;
            dgvProjects.Columns.AddRange(new DataGridViewColumn[] { clmName, clmDate });
            dgvProjects.Location = new Point(9, 42);
            dgvProjects.MultiSelect = false;
            dgvProjects.Name = "dgvProjects";
            dgvProjects.ReadOnly = true;
            dgvProjects.RowHeadersVisible = false;
            dgvProjects.RowTemplate.Height = 16;
            dgvProjects.SelectionMode = DataGridViewSelectionMode.FullRowSelect;
            dgvProjects.Size = new Size(422, 254);
            dgvProjects.TabIndex = 10;
            dgvProjects.CellMouseDoubleClick += dgvProjects_CellMouseDoubleClick;
            dgvProjects.CurrentCellChanged += dgvProjects_CurrentCellChanged;
            dgvProjects.KeyPress += dgvProjects_KeyPress;
            // 
            // btnShowDirectory
            // 
            btnShowDirectory.Anchor = AnchorStyles.Bottom | AnchorStyles.Left;
            btnShowDirectory.Image = (Image)resources.GetObject("btnShowDirectory.Image");
            btnShowDirectory.Location = new Point(13, 366);
            btnShowDirectory.Name = "btnShowDirectory";
            btnShowDirectory.Size = new Size(40, 29);
            btnShowDirectory.TabIndex = 10;
            btnToolTip.SetToolTip(btnShowDirectory, "*Project_Path_open");
            btnShowDirectory.UseVisualStyleBackColor = true;
            btnShowDirectory.Click += btnShowDirectory_Click;
            // 
            // DataGridViewTextBoxColumn1
            // 
            DataGridViewTextBoxColumn1.AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill;
            DataGridViewTextBoxColumn1.HeaderText = "*frmProjektDialog_clmName";
            DataGridViewTextBoxColumn1.Name = "DataGridViewTextBoxColumn1";
            DataGridViewTextBoxColumn1.ReadOnly = true;
            // 
            // DataGridViewTextBoxColumn2
            // 
            DataGridViewTextBoxColumn2.AutoSizeMode = DataGridViewAutoSizeColumnMode.None;
            DataGridViewTextBoxColumn2.HeaderText = "*frmProjektDialog_clmDate";
            DataGridViewTextBoxColumn2.Name = "DataGridViewTextBoxColumn2";
            DataGridViewTextBoxColumn2.ReadOnly = true;
            DataGridViewTextBoxColumn2.Width = 120;
            // 
            // txtFilter
            // 
            txtFilter.Anchor = AnchorStyles.Top | AnchorStyles.Left | AnchorStyles.Right;
            txtFilter.Location = new Point(9, 16);
            txtFilter.Name = "txtFilter";
            txtFilter.Size = new Size(422, 20);
            txtFilter.TabIndex = 11;
            txtFilter.TextChanged += txtFilter_TextChanged;
            // 
            // clmName
            // 
            clmName.AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill;
            clmName.HeaderText = "*frmProjektDialog_clmName";
            clmName.Name = "clmName";
            clmName.ReadOnly = true;
            // 
            // clmDate
            // 
            clmDate.AutoSizeMode = DataGridViewAutoSizeColumnMode.None;
            clmDate.HeaderText = "*frmProjektDialog_clmDate";
            clmDate.Name = "clmDate";
            clmDate.ReadOnly = true;
            clmDate.Width = 120;
            // 
            // frmProjektDialog
            // 
            AutoScaleDimensions = new SizeF(6F, 13F);
            AutoScaleMode = AutoScaleMode.Font;
            BackColor = Color.FromArgb(222, 222, 222);
            ClientSize = new Size(447, 401);
            Controls.Add(btnShowDirectory);
            Controls.Add(grpProjects);
            Controls.Add(grpCurrentDirectory);
            Controls.Add(btnCancel);
            Controls.Add(btnOK);
            KeyPreview = true;
            MinimizeBox = false;
            MinimumSize = new Size(340, 280);
            Name = "frmProjektDialog";
            ShowInTaskbar = false;
            Text = "*frmProjektDialog";
            grpCurrentDirectory.ResumeLayout(false);
            grpProjects.ResumeLayout(false);
            grpProjects.PerformLayout();
            ((ISupportInitialize)dgvProjects).EndInit();
            ResumeLayout(false);
        }

        /// <summary>
        /// Moves the grid's current cell to the row whose name equals the open project's name,
        /// ignoring case. For example, "pump" matches "Pump". Setting CurrentCell raises
        /// CurrentCellChanged, which fills FileName and FullName and enables OK. If no row matches,
        /// the current cell stays as it was. Errors are written to the error log instead of being
        /// thrown.
        /// </summary>
        private void SelectCurrentProject()
        {
            string projectName = null;

            try
            {
                if (dgvProjects.RowCount > 0)
                {
                    for (int i = 0; i <= dgvProjects.RowCount - 1; i++)
                    {
                        if (dgvProjects[0, i].Value != null)
                        {
                            projectName = dgvProjects[0, i].Value.ToString();
                            // The third argument true makes the comparison ignore case.
                            if (string.Compare(projectName, GlobalFile.glbProject.Projectname, true) == 0)
                            {
                                // Only the first matching row is selected, because the loop breaks
                                // here.
                                dgvProjects.CurrentCell = dgvProjects[0, i];
                                break;
                            }
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                GlobalFile.WriteToErrorLog(ex.ToString());
            }
            finally
            {
                projectName = null;
            }
        }

        /// <summary>
        /// Runs in this order: attach form events, set the three strings to empty, build the
        /// controls, then apply the mode. Control texts and headers are still language keys until
        /// Load runs.
        /// </summary>
        public frmProjektDialog(DialogMode mode)
        {
            FormClosing += frmProjektDialog_FormClosing;
            // With KeyPreview on, the form sees keys before its controls.
            KeyDown += frmProjektDialog_KeyDown;
            Load += frmProjektDialog_Load;

            // Starting from empty strings lets Path.Combine below join the folder with an empty
            // name, so FullName first equals the folder itself.
            m_Path = string.Empty;
            m_Filename = string.Empty;
            m_FullName = string.Empty;

            // Must run before the switch, because every case reads or changes the controls created
            // here.
            InitializeComponent();

            m_mode = mode;
            switch (mode)
            {
                // Opens the folder remembered for opening projects and preselects the project that
                // is currently loaded.
                case DialogMode.OpenProject:
                    {
                        Text = GlobalFile.Language.GetString("*openProjectTitle");
                        Icon = System.Drawing.Icon.FromHandle(Resources._16x16_Projekt_Öffnen.GetHicon());

                        m_Path = GlobalFile.openProjectPath;
                        Label1.Text = m_Path;
                        m_FullName = Path.Combine(m_Path, m_Filename);

                        // The grid must be filled before SelectCurrentProject, because the
                        // selection searches the grid rows.
                        FillListbox(m_Path);
                        SelectCurrentProject();

                        dgvProjects.CurrentCellChanged += dgvProjects_CurrentCellChanged;
                        dgvProjects.CellMouseDoubleClick += dgvProjects_CellMouseDoubleClick;
                    }
                    break;
                // Hides the filter and puts a new name box at the same spot. The suggested name is
                // the current project's name plus the first number whose file does not exist yet.
                // For example, if Pump1.Prj exists, the suggestion is "Pump2".
                case DialogMode.SaveProjectAs:
                    {
                        Text = GlobalFile.Language.GetString("*saveProjectAsTitle");
                        Icon = System.Drawing.Icon.FromHandle(Resources._16x16_Projekt_Speichern_Unter.GetHicon());

                        txtFilter.Visible = false;
                        txtFilter.Enabled = false;

                        // FullName starts as the current project's file, and the listed folder is
                        // derived from that file's directory.
                        m_FullName = GlobalFile.glbProject.Filename;
                        m_Path = Path.GetDirectoryName(GlobalFile.glbProject.Filename);
                        FillListbox(m_Path);
                        // The selection sets m_Filename through CurrentCellChanged and enables OK.
                        // The assignment of m_Filename below then replaces it with the bare
                        // project name.
                        SelectCurrentProject();

                        // The box is named "txtName" because CurrentCellChanged finds it by that
                        // name to copy a picked row into it.
                        var txtName = new TextBox();
                        grpProjects.Controls.Add(txtName);
                        txtName.Name = "txtName";
                        txtName.Left = 9;
                        txtName.Top = 16;
                        txtName.Width = 423;
                        txtName.BackColor = Color.LightYellow;
                        txtName.Anchor = AnchorStyles.Left | AnchorStyles.Top | AnchorStyles.Right;
                        txtName.SelectAll();
                        txtName.Show();
                        txtName.BringToFront();

                        // Save As may create a new folder from the folder browser.
                        m_canCreateNewFolder = true;
                        Label1.Text = m_Path;
                        m_Filename = GlobalFile.glbProject.Projectname;

                        // The number is appended as text, so a result of 3 turns "Pump" into
                        // "Pump3". A result of -1 leaves the name unchanged.
                        double freeNumber = GetFirstFreeNumber();
                        if (freeNumber > -1)
                        {
                            m_Filename += freeNumber;
                        }

                        txtName.Text = m_Filename;
                        dgvProjects.CurrentCellChanged += dgvProjects_CurrentCellChanged;
                        dgvProjects.CellMouseDoubleClick += dgvProjects_CellMouseDoubleClick;
                        // FileNameChanged keeps m_Filename in step with the box. EnterPressed
                        // confirms on Enter and drops some keys.
                        txtName.TextChanged += FileNameChanged;
                        txtName.KeyPress += EnterPressed;
                        // Puts the caret after the suggested name, so typing extends it.
                        txtName.SelectionStart = txtName.Text.Length;
                        txtName.Focus();
                    }
                    break;
                // Lists the current project's folder. FileName and FullName point to the loaded
                // project's .Prj file until a row is picked.
                case DialogMode.DeleteProject:
                    {
                        Text = GlobalFile.Language.GetString("*DeleteProject");
                        Icon = System.Drawing.Icon.FromHandle(Resources.Delete.GetHicon());

                        m_Path = Path.GetDirectoryName(GlobalFile.glbProject.Filename);
                        Label1.Text = m_Path;
                        FillListbox(m_Path);

                        m_Filename = GlobalFile.glbProject.Projectname + ".Prj";
                        m_FullName = Path.Combine(m_Path, m_Filename);

                        dgvProjects.CurrentCellChanged += dgvProjects_CurrentCellChanged;
                        dgvProjects.CellMouseDoubleClick += dgvProjects_CellMouseDoubleClick;
                        SelectCurrentProject();
                    }
                    break;
                // Same setup as Delete, but FullName starts as the project's stored Filename and
                // no icon is shown.
                case DialogMode.ExportProject:
                    {
                        Text = GlobalFile.Language.GetString("*exportProjectTitle");
                        ShowIcon = false;

                        m_FullName = GlobalFile.glbProject.Filename;
                        m_Path = Path.GetDirectoryName(GlobalFile.glbProject.Filename);
                        Label1.Text = m_Path;
                        m_Filename = GlobalFile.glbProject.Projectname + ".Prj";
                        FillListbox(m_Path);
                        dgvProjects.CurrentCellChanged += dgvProjects_CurrentCellChanged;
                        dgvProjects.CellMouseDoubleClick += dgvProjects_CellMouseDoubleClick;
                        SelectCurrentProject();
                    }
                    break;
                // Starts in the folder remembered for copying pictures or containers. No row is
                // preselected, so OK stays disabled until a row is picked.
                case DialogMode.CopyPicOrContainer:
                    {
                        Text = GlobalFile.Language.GetString("*CopyPicContainerTitle");
                        ShowIcon = false;

                        m_Path = GlobalFile.copyPath;
                        Label1.Text = m_Path;
                        m_FullName = Path.Combine(m_Path, m_Filename);

                        FillListbox(m_Path);
                        dgvProjects.CurrentCellChanged += dgvProjects_CurrentCellChanged;
                        dgvProjects.CellMouseDoubleClick += dgvProjects_CellMouseDoubleClick;

                    }
                    break;
                // Uses the same title key as the copy mode but starts in the remembered VDF group
                // import folder.
                case DialogMode.ImportVDFGroup:
                    {
                        Text = GlobalFile.Language.GetString("*CopyPicContainerTitle");
                        ShowIcon = false;

                        m_Path = GlobalFile.ImportVDFGroupPath;
                        Label1.Text = m_Path;
                        m_FullName = Path.Combine(m_Path, m_Filename);

                        FillListbox(m_Path);
                        dgvProjects.CurrentCellChanged += dgvProjects_CurrentCellChanged;
                        dgvProjects.CellMouseDoubleClick += dgvProjects_CellMouseDoubleClick;

                    }
                    break;
                // Starts in the remembered start-project folder, with no preselection.
                case DialogMode.SelectStartProject:
                    {
                        Text = GlobalFile.Language.GetString("*selectstartprojecttitle");
                        ShowIcon = false;

                        m_Path = GlobalFile.startProjectPath;
                        Label1.Text = m_Path;
                        m_FullName = Path.Combine(m_Path, m_Filename);

                        FillListbox(m_Path);
                        dgvProjects.CurrentCellChanged += dgvProjects_CurrentCellChanged;
                        dgvProjects.CellMouseDoubleClick += dgvProjects_CellMouseDoubleClick;

                    }
                    break;
                // Only a target folder is chosen here. The grid and its group are disabled, and OK
                // depends only on whether the folder exists. SelectedFolderChanged rechecks this
                // each time Label1's text changes, which happens whenever FilePath is set.
                case DialogMode.ImportProject:
                    {
                        Text = GlobalFile.Language.GetString("*importProjectToTitle");
                        ShowIcon = false;

                        m_Path = GlobalFile.importToPath;
                        Label1.Text = m_Path;
                        m_canCreateNewFolder = true;

                        FillListbox(m_Path);
                        dgvProjects.Enabled = false;
                        grpProjects.Enabled = false;
                        if (m_Path != null)
                            btnOK.Enabled = Directory.Exists(m_Path);
                        Label1.TextChanged += SelectedFolderChanged;
                    }
                    break;
                // Lets the user pick several rows. OK then returns their names through FullName
                // instead of a single file. The title is a fixed text and is not looked up in the
                // language table.
                case DialogMode.ExportProjectsAndDelete:
                    {
                        Text = "PROJEKT ARCHIVIERUNG (Export und Löschen)";
                        ShowIcon = false;

                        m_FullName = GlobalFile.glbProject.Filename;
                        m_Path = Path.GetDirectoryName(GlobalFile.glbProject.Filename);
                        Label1.Text = m_Path;
                        m_Filename = GlobalFile.glbProject.Projectname + ".Prj";
                        FillListbox(m_Path);
                        dgvProjects.CurrentCellChanged += dgvProjects_CurrentCellChanged;

                        dgvProjects.MultiSelect = true;
                    }
                    break;
                // Like ImportProject, OK follows folder existence. Here, however, the grid stays
                // usable and the browser offers no new-folder button.
                case DialogMode.ImportFB:
                    {
                        Text = GlobalFile.Language.GetString("*importProjectToTitle");
                        ShowIcon = false;

                        m_Path = Path.GetDirectoryName(GlobalFile.glbProject.Filename);
                        Label1.Text = m_Path;
                        m_canCreateNewFolder = false;

                        FillListbox(m_Path);
                        dgvProjects.Enabled = true;
                        grpProjects.Enabled = true;
                        if (m_Path != null)
                            btnOK.Enabled = Directory.Exists(m_Path);
                        Label1.TextChanged += SelectedFolderChanged;
                    }
                    break;
            }

            try
            {
                // Sorts the rows by name, ascending. Any error from sorting is ignored.
                dgvProjects.Sort(dgvProjects.Columns[0], ListSortDirection.Ascending);
            }
            catch (Exception ex)
            {
            }
        }

        /// <summary>
        /// Name of the chosen project. btnCancel empties it, and btnOK closes through its own Close
        /// call only when it is non-empty.
        /// </summary>
        public string FileName
        {
            get
            {
                return m_Filename;
            }
            set
            {
                m_Filename = value;
            }
        }

        /// <summary>
        /// Setting it moves the whole dialog to another folder: browser start path, label and grid.
        /// Outside Save As it also clears FileName, so a name from the old folder does not carry
        /// over. FullName is not touched here.
        /// </summary>
        public string FilePath
        {
            get
            {
                return m_Path;
            }
            set
            {
                m_Path = value;
                FolderBrowserDialog1.SelectedPath = m_Path;
                // Changing Label1's text raises SelectedFolderChanged in the two import modes that
                // subscribe to it.
                Label1.Text = m_Path;
                if (m_mode != DialogMode.SaveProjectAs)
                {
                    FileName = string.Empty;
                }

                FillListbox(m_Path);
            }
        }

        public string FullName
        {
            get
            {
                return m_FullName;
            }
            set
            {
                m_FullName = value;
            }
        }

        /// <summary>
        /// Tries 1, 2, 3 and so on, and returns the first n for which the project name plus n plus
        /// ".Prj" does not exist in m_Path. For example, with Pump1.Prj and Pump2.Prj present it
        /// returns 3.
        /// </summary>
        private double GetFirstFreeNumber()
        {
            double n = 1;

            do
            {
                // A whole-number double prints without decimals, so 3 becomes "3" in the file
                // name.
                if (!File.Exists(Path.Combine(m_Path, GlobalFile.glbProject.Projectname + n.ToString() + ".Prj")))
                {
                    return n;
                }
                n = n + 1;
            }
            while (!(n > double.MaxValue));

            return -1;
        }

        /// <summary>
        /// Stores size and position under an empty key. frmProjektDialog_Load reads them back
        /// through LoadFormState with the same key.
        /// </summary>
        private void frmProjektDialog_FormClosing(object sender, FormClosingEventArgs e)
        {
            GlobalFile.SaveFormState(this, "");
        }

        /// <summary>
        /// Escape closes the dialog and Enter presses OK. F1 opens a help topic chosen by mode;
        /// modes without a topic number open no help.
        /// </summary>
        private void frmProjektDialog_KeyDown(object sender, KeyEventArgs e)
        {
            if (e.KeyCode == Keys.Escape)
            {
                Close();
            }
            else if (e.KeyCode == Keys.Enter)
            {
                // While the filter box has focus, Enter is left to the filter and does not confirm
                // the dialog.
                if (!txtFilter.Focused)
                {
                    btnOK.PerformClick();
                    e.Handled = true;
                }
            }

            if (e.KeyCode == Keys.F1)
            {
                switch (m_mode)
                {
                    case DialogMode.OpenProject:
                        GlobalFile.CallHelp(this, 1220);
                        break;
                    case DialogMode.SaveProjectAs:
                        GlobalFile.CallHelp(this, 1240);
                        break;
                    case DialogMode.DeleteProject:
                        GlobalFile.CallHelp(this, 1250);
                        break;
                    case DialogMode.ExportProject:
                        GlobalFile.CallHelp(this, 1265);
                        break;
                    case DialogMode.CopyPicOrContainer:
                        GlobalFile.CallHelp(this, 1550);
                        break;
                    case DialogMode.ImportVDFGroup:
                        break;
                    case DialogMode.SelectStartProject:
                        break;
                    case DialogMode.ImportProject:
                        break;
                }
            }
        }

        /// <summary>
        /// Replaces language keys in the Text of child controls down to four levels of nesting. The
        /// form's own title is not part of this loop, because the constructor already translated
        /// it.
        /// </summary>
        private void frmProjektDialog_Load(object sender, EventArgs e)
        {
            foreach (Control c in this.Controls)
            {
                c.Text = GlobalFile.Language.GetString(c.Text);

                foreach (Control cc in c.Controls)
                {
                    cc.Text = GlobalFile.Language.GetString(cc.Text);

                    foreach (Control ccc in cc.Controls)
                    {
                        ccc.Text = GlobalFile.Language.GetString(ccc.Text);

                        foreach (Control cccc in ccc.Controls)
                        {
                            cccc.Text = GlobalFile.Language.GetString(cccc.Text);
                        }
                    }
                }
            }

            // Tooltips are set here, after translation, so they show translated text rather than
            // keys.
            ToolTip tt = btnToolTip;
            tt.SetToolTip(Button3, GlobalFile.Language.GetString("*frmProjektDialog_tooltipSelectFolder"));
            tt.SetToolTip(Button4, GlobalFile.Language.GetString("*frmProjektDialog_tooltipHome"));
            tt.SetToolTip(btnShowDirectory, GlobalFile.Language.GetString("*Project_Path_open"));
            tt = null;

            // Column headers are not controls, so the loop above misses them and they are
            // translated here.
            foreach (DataGridViewColumn c in dgvProjects.Columns)
            {
                c.HeaderText = GlobalFile.Language.GetString(c.HeaderText);
            }

            // Restores the size and position saved when the dialog last closed, after all texts
            // are in place.
            GlobalFile.LoadFormState(this, "");
            // In Save As the name box keeps focus so the user can type at once.
            if (m_mode != DialogMode.SaveProjectAs)
            {
                dgvProjects.Focus();
            }

        }


        /// <summary>
        /// Lists the .prj files of a folder, matching the extension in any case (.PRJ or .Prj).
        /// Each row gets the name without extension and the last write time. A null or missing
        /// folder leaves the rows as they were. Afterwards the grid is enabled in every mode except
        /// ImportProject. Errors such as denied access are logged, and the grid keeps its previous
        /// rows.
        /// </summary>
        public void FillListbox(string Path)
        {
            try
            {
                if (Path != null)
                {
                    if (Directory.Exists(Path))
                    {
                        var dir = new DirectoryInfo(Path);
                        // Array.FindAll returns an empty array when nothing matches, not null.
                        System.IO.FileInfo[] Files = Array.FindAll(dir.GetFiles(), f => string.Compare(f.Extension, ".prj", true) == 0);

                        // A missing folder leaves the grid rows as they were; an empty folder
                        // clears them.
                        if (Files != null)
                        {
                            dgvProjects.SuspendLayout();

                            // Setting RowCount on the unbound grid adds or removes rows to fit the
                            // file count. For example, 3 files leave exactly 3 rows, whose cells
                            // are then overwritten.
                            dgvProjects.RowCount = Files.Length;
                            for (int i = 0; i <= Files.Length - 1; i++)
                            {
                                // System.IO.Path is written out because the parameter named Path
                                // hides the class inside this method.
                                dgvProjects[0, i].Value = System.IO.Path.GetFileNameWithoutExtension(Files[i].Name);
                                // The date cell holds a DateTime value rather than text.
                                dgvProjects[1, i].Value = Files[i].LastWriteTime;
                            }
                            dgvProjects.ResumeLayout();
                        }
                    }
                }

                if (m_mode != DialogMode.ImportProject)
                {
                    dgvProjects.Enabled = true;
                }


            }
            catch (Exception ex)
            {
                GlobalFile.WriteToErrorLog(ex.ToString());
            }
        }

        /// <summary>
        /// Opens the folder browser, then takes FileName from the current row of the refilled grid.
        /// </summary>
        private void Button3_Click(object sender, EventArgs e)
        {
            ChangeFolder();

            if (dgvProjects.RowCount > 0 && dgvProjects.CurrentCell != null)
            {
                FileName = dgvProjects[0, dgvProjects.CurrentCell.RowIndex].Value.ToString();
            }
        }

        /// <summary>
        /// Clicking the path label opens the same folder browser as the browse button.
        /// </summary>
        private void Label1_Click(object sender, EventArgs e)
        {
            ChangeFolder();
        }

        /// <summary>
        /// Home button. It switches to the mode's remembered folder when the dialog is showing the
        /// default project folder and the remembered folder is set and different. Otherwise it goes
        /// to the default folder. For example, at the default folder with openProjectPath
        /// "D:\Proj", it goes to D:\Proj; pressing again returns to the default. The comparisons
        /// are case-sensitive. ExportProjectsAndDelete and ImportFB have no case here, so their
        /// folder does not change.
        /// </summary>
        private void Button4_Click(object sender, EventArgs e)
        {
            switch (m_mode)
            {
                case DialogMode.OpenProject:
                    if (string.Compare(FilePath, GlobalFile.DefaultProjectDirectory, false) == 0 && string.Compare(GlobalFile.openProjectPath, string.Empty, false) != 0 && string.Compare(GlobalFile.openProjectPath, GlobalFile.DefaultProjectDirectory, false) != 0)
                    {
                        FilePath = GlobalFile.openProjectPath;
                    }
                    else
                    {
                        FilePath = GlobalFile.DefaultProjectDirectory;
                    }
                    break;
                case DialogMode.SaveProjectAs:
                    if (string.Compare(FilePath, GlobalFile.DefaultProjectDirectory, false) == 0 && string.Compare(GlobalFile.saveProjectAsPath, string.Empty, false) != 0 && string.Compare(GlobalFile.saveProjectAsPath, GlobalFile.DefaultProjectDirectory, false) != 0)
                    {
                        FilePath = GlobalFile.saveProjectAsPath;
                    }
                    else
                    {
                        FilePath = GlobalFile.DefaultProjectDirectory;
                    }
                    break;
                case DialogMode.DeleteProject:
                    if (string.Compare(FilePath, GlobalFile.DefaultProjectDirectory, false) == 0 && string.Compare(GlobalFile.deleteProjectPath, string.Empty, false) != 0 && string.Compare(GlobalFile.deleteProjectPath, GlobalFile.DefaultProjectDirectory, false) != 0)
                    {
                        FilePath = GlobalFile.deleteProjectPath;
                    }
                    else
                    {
                        FilePath = GlobalFile.DefaultProjectDirectory;
                    }
                    break;
                case DialogMode.ExportProject:
                    if (string.Compare(FilePath, GlobalFile.DefaultProjectDirectory, false) == 0 && string.Compare(GlobalFile.exportSourcePath, string.Empty, false) != 0 && string.Compare(GlobalFile.exportSourcePath, GlobalFile.DefaultProjectDirectory, false) != 0)
                    {
                        FilePath = GlobalFile.exportSourcePath;
                    }
                    else
                    {
                        FilePath = GlobalFile.DefaultProjectDirectory;
                    }
                    break;
                case DialogMode.CopyPicOrContainer:
                    if (string.Compare(FilePath, GlobalFile.DefaultProjectDirectory, false) == 0 && string.Compare(GlobalFile.copyPath, string.Empty, false) != 0 && string.Compare(GlobalFile.copyPath, GlobalFile.DefaultProjectDirectory, false) != 0)
                    {
                        FilePath = GlobalFile.copyPath;
                    }
                    else
                    {
                        FilePath = GlobalFile.DefaultProjectDirectory;
                    }
                    break;
                case DialogMode.ImportVDFGroup:
                    if (string.Compare(FilePath, GlobalFile.DefaultProjectDirectory, false) == 0 && string.Compare(GlobalFile.ImportVDFGroupPath, string.Empty, false) != 0 && string.Compare(GlobalFile.ImportVDFGroupPath, GlobalFile.DefaultProjectDirectory, false) != 0)
                    {
                        FilePath = GlobalFile.ImportVDFGroupPath;
                    }
                    else
                    {
                        FilePath = GlobalFile.DefaultProjectDirectory;
                    }
                    break;
                case DialogMode.SelectStartProject:
                    if (string.Compare(FilePath, GlobalFile.DefaultProjectDirectory, false) == 0 && string.Compare(GlobalFile.startProjectPath, string.Empty, false) != 0 && string.Compare(GlobalFile.startProjectPath, GlobalFile.DefaultProjectDirectory, false) != 0)
                    {
                        FilePath = GlobalFile.startProjectPath;
                    }
                    else
                    {
                        FilePath = GlobalFile.DefaultProjectDirectory;
                    }
                    break;
                case DialogMode.ImportProject:
                    if (string.Compare(FilePath, GlobalFile.DefaultProjectDirectory, false) == 0 && string.Compare(GlobalFile.importToPath, string.Empty, false) != 0 && string.Compare(GlobalFile.importToPath, GlobalFile.DefaultProjectDirectory, false) != 0)
                    {
                        FilePath = GlobalFile.importToPath;
                    }
                    else
                    {
                        FilePath = GlobalFile.DefaultProjectDirectory;
                    }
                    break;
            }

            // As after the folder browser, the file name follows the current row; Save As keeps
            // the typed name.
            if (m_mode != DialogMode.SaveProjectAs && dgvProjects.RowCount > 0 && dgvProjects.CurrentCell != null)
            {
                FileName = dgvProjects[0, dgvProjects.CurrentCell.RowIndex].Value.ToString();
            }

            // After moving, OK is disabled until a row is picked again through CurrentCellChanged.
            // Save As and ImportProject are exempt because they do not need a selected row.
            if (m_mode != DialogMode.SaveProjectAs & m_mode != DialogMode.ImportProject)
                btnOK.Enabled = false;
        }

        /// <summary>
        /// Takes the project name from column 0 of the current row, whichever column is current.
        /// From it, FileName and FullName (folder + name + ".Prj") are set and OK is enabled. In
        /// Save As, the name is also copied into the name box. That raises FileNameChanged, so
        /// m_Filename becomes "Name.Prj".
        /// </summary>
        private void dgvProjects_CurrentCellChanged(object sender, EventArgs e)
        {
            string projName = null;
            try
            {
                if (dgvProjects.CurrentCell != null)
                {
                    if (dgvProjects.CurrentCell.Value != null)
                    {
                        // Column 0 is read even when the date cell is the current one, so clicking
                        // either cell picks the same project.
                        projName = dgvProjects[0, dgvProjects.CurrentCell.RowIndex].Value.ToString();

                        FileName = projName;
                        m_FullName = Path.Combine(m_Path, m_Filename + ".Prj");
                        btnOK.Enabled = true;

                        if (m_mode == DialogMode.SaveProjectAs)
                        {
                            // Only the first TextBox found in the group is examined. It is updated
                            // only if its name is txtName and it does not already hold the same
                            // text.
                            foreach (Control c in grpProjects.Controls)
                            {
                                if (c is TextBox)
                                {
                                    var txtName = (TextBox)c;

                                    if (string.Compare(txtName.Name, "txtName", StringComparison.OrdinalIgnoreCase) == 0 && string.Compare(txtName.Text, projName + ".Prj", false) != 0)
                                    {
                                        // The extension is kept in the box. btnOK_Click then sees
                                        // the ".prj" ending and does not append a second one.
                                        txtName.Text = projName + ".Prj";
                                    }
                                    txtName = null;

                                    break;
                                }
                            }
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                GlobalFile.WriteToErrorLog(ex.ToString());
            }
            finally
            {
                projName = null;
            }
        }

        /// <summary>
        /// Enables OK only when the label holds the path of an existing folder. A null or empty
        /// path, or any error while checking, disables it.
        /// </summary>
        private void SelectedFolderChanged(object sender, EventArgs e)
        {
            try
            {
                if (Label1.Text != null)
                {
                    if (string.Compare(Label1.Text, string.Empty, false) != 0)
                    {
                        btnOK.Enabled = Directory.Exists(Label1.Text);
                    }
                    else
                    {
                        btnOK.Enabled = false;
                    }
                }
                else
                {
                    btnOK.Enabled = false;
                }
            }
            catch (Exception ex)
            {
                btnOK.Enabled = false;
            }
        }

        /// <summary>
        /// Double-clicking confirms at once. In ExportProjectsAndDelete it goes through btnOK_Click
        /// so the name list is built. Other modes set DialogResult to OK and close without
        /// btnOK_Click, so FullName stays as CurrentCellChanged built it.
        /// </summary>
        private void dgvProjects_CellMouseDoubleClick(object sender, DataGridViewCellMouseEventArgs e)
        {
            try
            {
                if (dgvProjects.CurrentCell != null)
                {
                    if (dgvProjects.CurrentCell.RowIndex >= 0)
                    {
                        if (m_mode == DialogMode.ExportProjectsAndDelete)
                        {
                            btnOK.PerformClick();
                            return;
                        }
                        DialogResult = System.Windows.Forms.DialogResult.OK;
                        Close();
                    }
                }
            }
            catch (Exception ex)
            {
                GlobalFile.WriteToErrorLog(ex.ToString());
            }
        }

        /// <summary>
        /// ExportProjectsAndDelete puts every selected name into FullName, each followed by "\r\n";
        /// for rows A and B the result is "A\r\nB\r\n". With no row selected, nothing is written.
        /// Other modes call Close only when FileName is non-empty. Save As first rebuilds FullName
        /// from the folder and the typed name.
        /// </summary>
        private void btnOK_Click(object sender, EventArgs e)
        {
            if (m_mode == DialogMode.ExportProjectsAndDelete)
            {
                int cnt = dgvProjects.SelectedRows.Count;
                if (cnt > 0)
                {

                    string strProjs = "";
                    for (int i = 0; i <= cnt - 1; i++)
                    {
                        string strProj = "";
                        int index = dgvProjects.SelectedRows[i].Index;
                        strProj = dgvProjects[0, index].Value.ToString();
                        strProjs += strProj;
                        strProjs += "\r\n";
                    }

                    FullName = strProjs;
                    Close();
                    return;
                }
                return;
            }

            if (FileName.Length > 0)
            {
                if (m_mode == DialogMode.SaveProjectAs)
                {
                    m_FullName = Path.Combine(m_Path, m_Filename);
                    // The check ignores case by lowering the text. "Pump2" becomes
                    // folder\Pump2.Prj, while "Pump2.prj" is left as typed.
                    if (!m_FullName.ToLower().EndsWith(".prj"))
                        m_FullName += ".Prj";
                }
                Close();
            }
        }

        /// <summary>
        /// An empty FileName is what the dialog leaves behind after Cancel.
        /// </summary>
        private void btnCancel_Click(object sender, EventArgs e)
        {
            FileName = string.Empty;
            Close();
        }

        private void btnChangeDirectory_Click(object sender, EventArgs e)
        {
            ChangeFolder();
        }

        /// <summary>
        /// Shows the folder browser at the current folder, with a new-folder button only where
        /// m_canCreateNewFolder allows it. On OK, the dialog moves to the chosen folder through
        /// FilePath. The folder is also stored in the GlobalFile path that belongs to the mode,
        /// before updatePaths is called. Cancel changes nothing.
        /// </summary>
        private void ChangeFolder()
        {
            FolderBrowserDialog1.Description = GlobalFile.Language.GetString("*frmProjektDialog_SelectFolder");
            FolderBrowserDialog1.SelectedPath = m_Path;
            FolderBrowserDialog1.ShowNewFolderButton = m_canCreateNewFolder;

            if (FolderBrowserDialog1.ShowDialog() == DialogResult.OK)
            {
                FilePath = FolderBrowserDialog1.SelectedPath;

                // ExportProjectsAndDelete and ImportFB have no case here, so their chosen folder
                // is not remembered. updatePaths is still called for them.
                switch (m_mode)
                {
                    case DialogMode.OpenProject:
                        GlobalFile.openProjectPath = FolderBrowserDialog1.SelectedPath;
                        break;
                    case DialogMode.SaveProjectAs:
                        GlobalFile.saveProjectAsPath = FolderBrowserDialog1.SelectedPath;
                        break;
                    case DialogMode.DeleteProject:
                        GlobalFile.deleteProjectPath = FolderBrowserDialog1.SelectedPath;
                        break;
                    case DialogMode.ExportProject:
                        GlobalFile.exportSourcePath = FolderBrowserDialog1.SelectedPath;
                        break;
                    case DialogMode.CopyPicOrContainer:
                        GlobalFile.copyPath = FolderBrowserDialog1.SelectedPath;
                        break;
                    case DialogMode.ImportVDFGroup:
                        GlobalFile.ImportVDFGroupPath = FolderBrowserDialog1.SelectedPath;
                        break;
                    case DialogMode.SelectStartProject:
                        GlobalFile.startProjectPath = FolderBrowserDialog1.SelectedPath;
                        break;
                    case DialogMode.ImportProject:
                        GlobalFile.importToPath = FolderBrowserDialog1.SelectedPath;
                        break;
                }

                GlobalFile.updatePaths();
            }
        }

        /// <summary>
        /// Copies the trimmed box text into m_Filename. OK is enabled only while that text is not
        /// empty; for example, "  " disables it.
        /// </summary>
        private void FileNameChanged(object sender, EventArgs e)
        {
            if (sender is TextBox)
            {
                var tb = (TextBox)sender;
                m_Filename = tb.Text.Trim();
                btnOK.Enabled = string.Compare(tb.Text.Trim(), string.Empty, false) != 0;
                tb = null;
            }
        }

        /// <summary>
        /// A carriage return presses OK. The other listed character codes are marked handled, so
        /// they are never inserted into the name box.
        /// </summary>
        private void EnterPressed(object sender, KeyPressEventArgs e)
        {
            char ch = e.KeyChar;

            if (ch == (char)13)
            {
                btnOK.PerformClick();
            }
            else if (ch == (char)92 || ch == (char)47 || ch == (char)58 || ch == (char)42 || ch == (char)63 || ch == (char)34 || ch == (char)60 || ch == (char)62 || ch == (char)124 || ch == (char)46 || ch == (char)91 || ch == (char)93)
            {
                e.Handled = true;
            }
        }
        /// <summary>
        /// Turns the filter text into search terms and a match kind. Every row is then shown or
        /// hidden by MatchProjectName. Text containing a space drops all asterisks and requires
        /// every word to appear somewhere; "pu va" keeps "PumpValve". An empty filter shows every
        /// row, because the only term is empty and is skipped. Save As ignores the filter.
        /// </summary>
        private void txtFilter_TextChanged(object sender, EventArgs e)
        {
            string projName = null;
            string[] searchStrings = null;

            try
            {
                if (m_mode == DialogMode.SaveProjectAs)
                    return;

                if (dgvProjects.RowCount > 0)
                {
                    StringMatch match;

                    if (txtFilter.Text.Contains(" "))
                    {
                        match = StringMatch.Anywhere;
                        // Two spaces in a row give an empty term. MatchProjectName skips empty
                        // terms, so they match everything.
                        searchStrings = txtFilter.Text.Replace("*", string.Empty).Split(' ');
                    }
                    else if (txtFilter.Text.StartsWith("*") && txtFilter.Text.EndsWith("*"))
                    {
                        match = StringMatch.StringMiddle;
                        searchStrings = new string[1];
                        searchStrings[0] = txtFilter.Text.Replace("*", string.Empty).Trim();
                    }
                    else if (txtFilter.Text.StartsWith("*"))
                    {
                        match = StringMatch.StringEnd;
                        searchStrings = new string[1];
                        searchStrings[0] = txtFilter.Text.Replace("*", string.Empty).Trim();
                    }
                    else if (txtFilter.Text.EndsWith("*"))
                    {
                        match = StringMatch.StringStart;
                        searchStrings = new string[1];
                        searchStrings[0] = txtFilter.Text.Replace("*", string.Empty).Trim();
                    }
                    else
                    {
                        match = StringMatch.Anywhere;
                        searchStrings = new string[1];
                        searchStrings[0] = txtFilter.Text.Trim();
                    }

                    for (int i = 0; i <= dgvProjects.RowCount - 1; i++)
                    {
                        if (dgvProjects[0, i].Value != null)
                        {
                            projName = dgvProjects[0, i].Value.ToString();
                            dgvProjects.Rows[i].Visible = MatchProjectName(projName, searchStrings, match);
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                GlobalFile.WriteToErrorLog(ex.ToString());
            }
            finally
            {
                projName = null;
                searchStrings = null;
            }
        }

        /// <summary>
        /// Returns false for an empty name or an empty term list. With several terms or the
        /// Anywhere kind, every non-empty term must occur somewhere. The other kinds test the
        /// start, the end, or a position strictly inside the name. All comparisons are
        /// invariant-culture and ignore case. Errors are logged and return false.
        /// </summary>
        private bool MatchProjectName(string prjName, string[] matchStrings, StringMatch match)
        {
            bool b = false;

            try
            {
                if (!string.IsNullOrEmpty(prjName))
                {
                    if (matchStrings != null && matchStrings.Length > 0)
                    {
                        if (matchStrings.Length > 1 || match == StringMatch.Anywhere)
                        {
                            b = true;
                            for (int i = 0; i <= matchStrings.Length - 1; i++)
                            {
                                if (!string.IsNullOrEmpty(matchStrings[i]) && prjName.IndexOf(matchStrings[i], StringComparison.InvariantCultureIgnoreCase) < 0)
                                {
                                    b = false;
                                    break;
                                }
                            }
                        }
                        else if (match == StringMatch.StringStart)
                        {
                            b = prjName.StartsWith(matchStrings[0], StringComparison.InvariantCultureIgnoreCase);
                        }
                        else if (match == StringMatch.StringEnd)
                        {
                            b = prjName.EndsWith(matchStrings[0], StringComparison.InvariantCultureIgnoreCase);
                        }
                        else if (match == StringMatch.StringMiddle) 
                        {
                            int idx = prjName.IndexOf(matchStrings[0], StringComparison.InvariantCultureIgnoreCase);
                            // The term must neither start at index 0 nor reach the last character.
                            // On "Pump", "*um*" gives index 1 and 4 > 3, so it matches. "*Pu*"
                            // gives index 0, so it does not.
                            b = idx > 0 && prjName.Length > idx + matchStrings[0].Length;
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                GlobalFile.WriteToErrorLog(ex.ToString());
            }
            return b;
        }

        /// <summary>
        /// Starts Explorer with the folder joined to FileName, quoted so paths with spaces stay one
        /// argument. Nothing happens while FileName is empty.
        /// </summary>
        private void btnShowDirectory_Click(object sender, EventArgs e)
        {
            if (FileName.Length > 0)
            {
                string showPath = Path.Combine(m_Path, m_Filename);
                Microsoft.VisualBasic.Interaction.Shell("explorer.exe \"" + showPath + "\"", Microsoft.VisualBasic.AppWinStyle.NormalFocus);
            }
        }
        /// <summary>
        /// Jumps to the first row whose name starts with the typed character, ignoring case, for
        /// key codes inside the listed ranges. That row is made visible and current, which also
        /// updates FileName through CurrentCellChanged. Errors are ignored.
        /// </summary>
        private void dgvProjects_KeyPress(object sender, KeyPressEventArgs e)
        {
            try 
            { 
                int asc = Microsoft.VisualBasic.Strings.Asc(e.KeyChar.ToString().ToUpper());
                string c = e.KeyChar.ToString().ToUpper();

                if ((asc >= 65 && asc <= 92) || (asc >= 48 && asc <= 58) || (asc == 95))
                {
                    for (int i = 0; i <= dgvProjects.RowCount - 1; i++)
                    {
                        if (dgvProjects[0, i].Value != null && dgvProjects[0, i].Value.ToString().ToUpper().StartsWith(c))
                        {
                            dgvProjects.Rows[i].Visible = true;
                            dgvProjects.CurrentCell = dgvProjects[0, i];
                            break;
                        }
                    }
                }
            }
            catch (Exception ex)
            {
            }
        }

    }
}
