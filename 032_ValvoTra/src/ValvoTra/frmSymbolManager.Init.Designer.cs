using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using System.Collections.Generic;
using System.DirectoryServices;
using System.Drawing.Design;
using System.Drawing.Printing;
using System.Runtime.CompilerServices;
using System.Timers;
using System.Xml.Serialization;
using ValvoTra.My;

namespace ValvoTra
{
    [DesignerGenerated()]
    public partial class frmSymbolManager : Form
    {

        internal virtual GroupBox grpCALLAROSymbols
        {
            get
            {
                return _grpCALLAROSymbols;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _grpCALLAROSymbols = value;
            }
        }

        [System.Diagnostics.DebuggerStepThrough()]
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(ValvoTra.frmSymbolManager));
            System.Windows.Forms.DataGridViewCellStyle dataGridViewCellStyle1 = new System.Windows.Forms.DataGridViewCellStyle();
            System.Windows.Forms.DataGridViewCellStyle dataGridViewCellStyle3 = new System.Windows.Forms.DataGridViewCellStyle();
            this.grpCALLAROSymbols = new System.Windows.Forms.GroupBox();
            this.Panel1 = new System.Windows.Forms.Panel();
            this.LblProject = new System.Windows.Forms.Label();
            this.cmbProjects = new System.Windows.Forms.ComboBox();
            this.splitCALLAROSymbols = new System.Windows.Forms.SplitContainer();
            this.spltCALLARO = new System.Windows.Forms.SplitContainer();
            this.btnCALLAROUp = new System.Windows.Forms.Button();
            this.btnCALLARODown = new System.Windows.Forms.Button();
            this.dgvCALLAROGroups = new System.Windows.Forms.DataGridView();
            this.grpProjectSymbols = new System.Windows.Forms.GroupBox();
            this.splitProjectSymbols = new System.Windows.Forms.SplitContainer();
            this.spltProject = new System.Windows.Forms.SplitContainer();
            this.btnProjectUp = new System.Windows.Forms.Button();
            this.btnProjectDown = new System.Windows.Forms.Button();
            this.dgvProjectGroups = new System.Windows.Forms.DataGridView();
            this.btnOK = new System.Windows.Forms.Button();
            this.splitContainer = new System.Windows.Forms.SplitContainer();
            this.pnlTrash = new System.Windows.Forms.Panel();
            this.btnCALLAROSymbols = new System.Windows.Forms.Button();
            this.conMenu = new System.Windows.Forms.ContextMenuStrip(this.components);
            this.InOrignalgrößeAnzeigenToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.conEdit = new System.Windows.Forms.ToolStripMenuItem();
            this.conEditDefaultApp = new System.Windows.Forms.ToolStripMenuItem();
            this.ToolStripSeparator2 = new System.Windows.Forms.ToolStripSeparator();
            this.conCopy = new System.Windows.Forms.ToolStripMenuItem();
            this.conCut = new System.Windows.Forms.ToolStripMenuItem();
            this.conPaste = new System.Windows.Forms.ToolStripMenuItem();
            this.conDelete = new System.Windows.Forms.ToolStripMenuItem();
            this.ToolStripSeparator1 = new System.Windows.Forms.ToolStripSeparator();
            this.conColor = new System.Windows.Forms.ToolStripMenuItem();
            this.BtnPrintToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.FrmSymbolsCheckSymbolsToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.Document = new System.Drawing.Printing.PrintDocument();
            this.DirectoryEntry1 = new System.DirectoryServices.DirectoryEntry();
            this.DirectoryEntry2 = new System.DirectoryServices.DirectoryEntry();
            this.BtnSymbolOrdner = new System.Windows.Forms.Button();
            this.grpCALLAROSymbols.SuspendLayout();
            this.splitCALLAROSymbols.Panel1.SuspendLayout();
            this.splitCALLAROSymbols.SuspendLayout();
            this.spltCALLARO.Panel1.SuspendLayout();
            this.spltCALLARO.Panel2.SuspendLayout();
            this.spltCALLARO.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.dgvCALLAROGroups)).BeginInit();
            this.grpProjectSymbols.SuspendLayout();
            this.splitProjectSymbols.Panel1.SuspendLayout();
            this.splitProjectSymbols.SuspendLayout();
            this.spltProject.Panel1.SuspendLayout();
            this.spltProject.Panel2.SuspendLayout();
            this.spltProject.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.dgvProjectGroups)).BeginInit();
            this.splitContainer.Panel1.SuspendLayout();
            this.splitContainer.Panel2.SuspendLayout();
            this.splitContainer.SuspendLayout();
            this.conMenu.SuspendLayout();
            this.SuspendLayout();
            // 
            // grpCALLAROSymbols
            // 
            this.grpCALLAROSymbols.Anchor = (System.Windows.Forms.AnchorStyles)(System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left | System.Windows.Forms.AnchorStyles.Right);
            this.grpCALLAROSymbols.Controls.Add(this.Panel1);
            this.grpCALLAROSymbols.Controls.Add(this.LblProject);
            this.grpCALLAROSymbols.Controls.Add(this.cmbProjects);
            this.grpCALLAROSymbols.Controls.Add(this.splitCALLAROSymbols);
            this.grpCALLAROSymbols.Location = new System.Drawing.Point(3, 3);
            this.grpCALLAROSymbols.Name = "grpCALLAROSymbols";
            this.grpCALLAROSymbols.Size = new System.Drawing.Size(406, 481);
            this.grpCALLAROSymbols.TabIndex = 0;
            this.grpCALLAROSymbols.TabStop = false;
            // 
            // Panel1
            // 
            this.Panel1.AllowDrop = true;
            this.Panel1.Anchor = (System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left) | System.Windows.Forms.AnchorStyles.Right);
            this.Panel1.BackColor = Color.FromArgb(255, 192, 128);
            this.Panel1.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center;
            this.Panel1.Location = new System.Drawing.Point(1, 239);
            this.Panel1.Name = "Panel1";
            this.Panel1.Size = new System.Drawing.Size(404, 29);
            this.Panel1.TabIndex = 8;
            // 
            // LblProject
            // 
            this.LblProject.AutoSize = true;
            this.LblProject.Location = new System.Drawing.Point(1, 1);
            this.LblProject.Name = "LblProject";
            this.LblProject.Size = new System.Drawing.Size(81, 13);
            this.LblProject.TabIndex = 6;
            this.LblProject.Text = "*frmCopy_lblSrc";
            // 
            // cmbProjects
            // 
            this.cmbProjects.Anchor = (System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) | System.Windows.Forms.AnchorStyles.Right);
            this.cmbProjects.BackColor = Color.White;
            this.cmbProjects.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cmbProjects.FormattingEnabled = true;
            this.cmbProjects.ItemHeight = 13;
            this.cmbProjects.Location = new System.Drawing.Point(41, -3);
            this.cmbProjects.Name = "cmbProjects";
            this.cmbProjects.Size = new System.Drawing.Size(341, 21);
            this.cmbProjects.TabIndex = 0;
            // 
            // splitCALLAROSymbols
            // 
            this.splitCALLAROSymbols.Anchor = (System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom)
            | System.Windows.Forms.AnchorStyles.Left)
            | System.Windows.Forms.AnchorStyles.Right));
            this.splitCALLAROSymbols.Location = new System.Drawing.Point(6, 15);
            this.splitCALLAROSymbols.Name = "splitCALLAROSymbols";
            // 
            // splitCALLAROSymbols.Panel1
            // 
            this.splitCALLAROSymbols.Panel1.Controls.Add(this.spltCALLARO);
            this.splitCALLAROSymbols.Panel1.Controls.Add(this.dgvCALLAROGroups);
            this.splitCALLAROSymbols.Size = new System.Drawing.Size(390, 460);
            this.splitCALLAROSymbols.SplitterDistance = 110;
            this.splitCALLAROSymbols.TabIndex = 3;
            // 
            // spltCALLARO
            // 
            this.spltCALLARO.Anchor = (System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left) | System.Windows.Forms.AnchorStyles.Right);
            this.spltCALLARO.IsSplitterFixed = true;
            this.spltCALLARO.Location = new System.Drawing.Point(4, 430);
            this.spltCALLARO.Name = "spltCALLARO";
            // 
            // spltCALLARO.Panel1
            // 
            this.spltCALLARO.Panel1.Controls.Add(this.btnCALLAROUp);
            this.spltCALLARO.Panel1MinSize = 44;
            // 
            // spltCALLARO.Panel2
            // 
            this.spltCALLARO.Panel2.Controls.Add(this.btnCALLARODown);
            this.spltCALLARO.Size = new System.Drawing.Size(103, 30);
            this.spltCALLARO.SplitterDistance = 49;
            this.spltCALLARO.SplitterWidth = 1;
            this.spltCALLARO.TabIndex = 3;
            // 
            // btnCALLAROUp
            // 
            this.btnCALLAROUp.Dock = System.Windows.Forms.DockStyle.Fill;
            this.btnCALLAROUp.Enabled = false;
            this.btnCALLAROUp.Image = (Image)resources.GetObject("btnCALLAROUp.Image");
            this.btnCALLAROUp.Location = new System.Drawing.Point(0, 0);
            this.btnCALLAROUp.Name = "btnCALLAROUp";
            this.btnCALLAROUp.Size = new System.Drawing.Size(49, 30);
            this.btnCALLAROUp.TabIndex = 4;
            this.btnCALLAROUp.UseVisualStyleBackColor = true;
            // 
            // btnCALLARODown
            // 
            this.btnCALLARODown.Dock = System.Windows.Forms.DockStyle.Fill;
            this.btnCALLARODown.Image = (Image)resources.GetObject("btnCALLARODown.Image");
            this.btnCALLARODown.Location = new System.Drawing.Point(0, 0);
            this.btnCALLARODown.Name = "btnCALLARODown";
            this.btnCALLARODown.Size = new System.Drawing.Size(53, 30);
            this.btnCALLARODown.TabIndex = 5;
            this.btnCALLARODown.UseVisualStyleBackColor = true;
            // 
            // dgvCALLAROGroups
            // 
            this.dgvCALLAROGroups.AllowUserToAddRows = false;
            this.dgvCALLAROGroups.AllowUserToDeleteRows = false;
            this.dgvCALLAROGroups.AllowUserToResizeColumns = false;
            this.dgvCALLAROGroups.AllowUserToResizeRows = false;
            this.dgvCALLAROGroups.Anchor = (System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom)
            | System.Windows.Forms.AnchorStyles.Left)
            | System.Windows.Forms.AnchorStyles.Right));
            this.dgvCALLAROGroups.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill;
            this.dgvCALLAROGroups.CellBorderStyle = System.Windows.Forms.DataGridViewCellBorderStyle.None;
            this.dgvCALLAROGroups.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize;
            this.dgvCALLAROGroups.ColumnHeadersVisible = false;
            dataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft;
            dataGridViewCellStyle1.BackColor = SystemColors.Window;
            dataGridViewCellStyle1.Font = new Font("Microsoft Sans Serif", 9.75f, FontStyle.Regular, GraphicsUnit.Point, ((byte)(0)));
            dataGridViewCellStyle1.ForeColor = SystemColors.ControlText;
            dataGridViewCellStyle1.SelectionBackColor = Color.LightGray;
            dataGridViewCellStyle1.SelectionForeColor = SystemColors.HighlightText;
            dataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.False;
            this.dgvCALLAROGroups.DefaultCellStyle = dataGridViewCellStyle1;
            this.dgvCALLAROGroups.Location = new System.Drawing.Point(4, 4);
            this.dgvCALLAROGroups.MultiSelect = false;
            this.dgvCALLAROGroups.Name = "dgvCALLAROGroups";
            this.dgvCALLAROGroups.RowHeadersVisible = false;
            this.dgvCALLAROGroups.RowTemplate.Height = 18;
            this.dgvCALLAROGroups.Size = new System.Drawing.Size(103, 425);
            this.dgvCALLAROGroups.TabIndex = 0;
            // 
            // grpProjectSymbols
            // 
            this.grpProjectSymbols.Anchor = (System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom)
            | System.Windows.Forms.AnchorStyles.Left)
            | System.Windows.Forms.AnchorStyles.Right));
            this.grpProjectSymbols.Controls.Add(this.splitProjectSymbols);
            this.grpProjectSymbols.Location = new System.Drawing.Point(3, 3);
            this.grpProjectSymbols.Name = "grpProjectSymbols";
            this.grpProjectSymbols.Size = new System.Drawing.Size(402, 481);
            this.grpProjectSymbols.TabIndex = 1;
            this.grpProjectSymbols.TabStop = false;
            this.grpProjectSymbols.Text = "*frmSymbolManager_grpProjectSymbols";
            // 
            // splitProjectSymbols
            // 
            this.splitProjectSymbols.Anchor = (System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom)
            | System.Windows.Forms.AnchorStyles.Left)
            | System.Windows.Forms.AnchorStyles.Right));
            this.splitProjectSymbols.Location = new System.Drawing.Point(6, 15);
            this.splitProjectSymbols.Name = "splitProjectSymbols";
            // 
            // splitProjectSymbols.Panel1
            // 
            this.splitProjectSymbols.Panel1.Controls.Add(this.spltProject);
            this.splitProjectSymbols.Panel1.Controls.Add(this.dgvProjectGroups);
            this.splitProjectSymbols.Size = new System.Drawing.Size(390, 460);
            this.splitProjectSymbols.SplitterDistance = 110;
            this.splitProjectSymbols.TabIndex = 2;
            // 
            // spltProject
            // 
            this.spltProject.Anchor = (System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left) | System.Windows.Forms.AnchorStyles.Right);
            this.spltProject.IsSplitterFixed = true;
            this.spltProject.Location = new System.Drawing.Point(3, 430);
            this.spltProject.Name = "spltProject";
            // 
            // spltProject.Panel1
            // 
            this.spltProject.Panel1.Controls.Add(this.btnProjectUp);
            this.spltProject.Panel1MinSize = 44;
            // 
            // spltProject.Panel2
            // 
            this.spltProject.Panel2.Controls.Add(this.btnProjectDown);
            this.spltProject.Size = new System.Drawing.Size(103, 30);
            this.spltProject.SplitterDistance = 49;
            this.spltProject.SplitterWidth = 1;
            this.spltProject.TabIndex = 2;
            // 
            // btnProjectUp
            // 
            this.btnProjectUp.Dock = System.Windows.Forms.DockStyle.Fill;
            this.btnProjectUp.Enabled = false;
            this.btnProjectUp.Image = (Image)resources.GetObject("btnProjectUp.Image");
            this.btnProjectUp.Location = new System.Drawing.Point(0, 0);
            this.btnProjectUp.Name = "btnProjectUp";
            this.btnProjectUp.Size = new System.Drawing.Size(49, 30);
            this.btnProjectUp.TabIndex = 2;
            this.btnProjectUp.UseVisualStyleBackColor = true;
            // 
            // btnProjectDown
            // 
            this.btnProjectDown.Dock = System.Windows.Forms.DockStyle.Fill;
            this.btnProjectDown.Image = (Image)resources.GetObject("btnProjectDown.Image");
            this.btnProjectDown.Location = new System.Drawing.Point(0, 0);
            this.btnProjectDown.Name = "btnProjectDown";
            this.btnProjectDown.Size = new System.Drawing.Size(53, 30);
            this.btnProjectDown.TabIndex = 3;
            this.btnProjectDown.UseVisualStyleBackColor = true;
            // 
            // dgvProjectGroups
            // 
            this.dgvProjectGroups.AllowUserToAddRows = false;
            this.dgvProjectGroups.AllowUserToDeleteRows = false;
            this.dgvProjectGroups.AllowUserToResizeColumns = false;
            this.dgvProjectGroups.AllowUserToResizeRows = false;
            this.dgvProjectGroups.Anchor = (System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom)
            | System.Windows.Forms.AnchorStyles.Left)
            | System.Windows.Forms.AnchorStyles.Right));
            this.dgvProjectGroups.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill;
            this.dgvProjectGroups.CellBorderStyle = System.Windows.Forms.DataGridViewCellBorderStyle.None;
            this.dgvProjectGroups.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize;
            this.dgvProjectGroups.ColumnHeadersVisible = false;
            dataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft;
            dataGridViewCellStyle3.BackColor = SystemColors.Window;
            dataGridViewCellStyle3.Font = new Font("Microsoft Sans Serif", 9.75f, FontStyle.Regular, GraphicsUnit.Point, ((byte)(0)));
            dataGridViewCellStyle3.ForeColor = SystemColors.ControlText;
            dataGridViewCellStyle3.SelectionBackColor = Color.LightGray;
            dataGridViewCellStyle3.SelectionForeColor = SystemColors.HighlightText;
            dataGridViewCellStyle3.WrapMode = System.Windows.Forms.DataGridViewTriState.False;
            this.dgvProjectGroups.DefaultCellStyle = dataGridViewCellStyle3;
            this.dgvProjectGroups.Location = new System.Drawing.Point(3, 4);
            this.dgvProjectGroups.MultiSelect = false;
            this.dgvProjectGroups.Name = "dgvProjectGroups";
            this.dgvProjectGroups.RowHeadersVisible = false;
            this.dgvProjectGroups.RowTemplate.Height = 18;
            this.dgvProjectGroups.Size = new System.Drawing.Size(103, 425);
            this.dgvProjectGroups.TabIndex = 1;
            // 
            // btnOK
            // 
            this.btnOK.Anchor = (System.Windows.Forms.AnchorStyles)(System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right);
            this.btnOK.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.btnOK.Location = new System.Drawing.Point(725, 493);
            this.btnOK.Name = "btnOK";
            this.btnOK.Size = new System.Drawing.Size(108, 29);
            this.btnOK.TabIndex = 3;
            this.btnOK.Text = "*btnClose";
            this.btnOK.UseVisualStyleBackColor = true;
            // 
            // splitContainer
            // 
            this.splitContainer.Anchor = (System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom)
            | System.Windows.Forms.AnchorStyles.Left)
            | System.Windows.Forms.AnchorStyles.Right));
            this.splitContainer.IsSplitterFixed = true;
            this.splitContainer.Location = new System.Drawing.Point(12, 0);
            this.splitContainer.Name = "splitContainer";
            // 
            // splitContainer.Panel1
            // 
            this.splitContainer.Panel1.Controls.Add(this.grpCALLAROSymbols);
            // 
            // splitContainer.Panel2
            // 
            this.splitContainer.Panel2.Controls.Add(this.grpProjectSymbols);
            this.splitContainer.Size = new System.Drawing.Size(824, 487);
            this.splitContainer.SplitterDistance = 412;
            this.splitContainer.TabIndex = 4;
            // 
            // pnlTrash
            // 
            this.pnlTrash.AllowDrop = true;
            this.pnlTrash.Anchor = (System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left) | System.Windows.Forms.AnchorStyles.Right);
            this.pnlTrash.BackColor = Color.FromArgb(255, 128, 128);
            this.pnlTrash.BackgroundImage = My.Resources.Resources.Delete;
            this.pnlTrash.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center;
            this.pnlTrash.Location = new System.Drawing.Point(15, 493);
            this.pnlTrash.Name = "pnlTrash";
            this.pnlTrash.Size = new System.Drawing.Size(449, 29);
            this.pnlTrash.TabIndex = 5;
            this.pnlTrash.Visible = false;
            // 
            // btnCALLAROSymbols
            // 
            this.btnCALLAROSymbols.Anchor = (System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) | System.Windows.Forms.AnchorStyles.Left);
            this.btnCALLAROSymbols.FlatAppearance.BorderColor = Color.FromArgb(222, 222, 222);
            this.btnCALLAROSymbols.FlatAppearance.BorderSize = 0;
            this.btnCALLAROSymbols.FlatAppearance.MouseDownBackColor = Color.FromArgb(222, 222, 222);
            this.btnCALLAROSymbols.FlatAppearance.MouseOverBackColor = Color.FromArgb(222, 222, 222);
            this.btnCALLAROSymbols.FlatStyle = System.Windows.Forms.FlatStyle.Flat;
            this.btnCALLAROSymbols.Location = new System.Drawing.Point(0, 18);
            this.btnCALLAROSymbols.Name = "btnCALLAROSymbols";
            this.btnCALLAROSymbols.Size = new System.Drawing.Size(15, 454);
            this.btnCALLAROSymbols.TabIndex = 1;
            this.btnCALLAROSymbols.Text = "<<<";
            this.btnCALLAROSymbols.UseVisualStyleBackColor = true;
            // 
            // conMenu
            // 
            this.conMenu.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.InOrignalgrößeAnzeigenToolStripMenuItem,
            this.conEdit,
            this.conEditDefaultApp,
            this.ToolStripSeparator2,
            this.conCopy,
            this.conCut,
            this.conPaste,
            this.conDelete,
            this.ToolStripSeparator1,
            this.conColor,
            this.BtnPrintToolStripMenuItem,
            this.FrmSymbolsCheckSymbolsToolStripMenuItem});
            this.conMenu.Name = "conMenu";
            this.conMenu.Size = new System.Drawing.Size(227, 236);
            // 
            // InOrignalgrößeAnzeigenToolStripMenuItem
            // 
            this.InOrignalgrößeAnzeigenToolStripMenuItem.Enabled = false;
            this.InOrignalgrößeAnzeigenToolStripMenuItem.Name = "InOrignalgrößeAnzeigenToolStripMenuItem";
            this.InOrignalgrößeAnzeigenToolStripMenuItem.Size = new System.Drawing.Size(226, 22);
            this.InOrignalgrößeAnzeigenToolStripMenuItem.Text = "*frmStyles_grpPreview";
            // 
            // conEdit
            // 
            this.conEdit.Enabled = false;
            this.conEdit.Name = "conEdit";
            this.conEdit.Size = new System.Drawing.Size(226, 22);
            this.conEdit.Text = "*edit";
            // 
            // conEditDefaultApp
            // 
            this.conEditDefaultApp.Enabled = false;
            this.conEditDefaultApp.Name = "conEditDefaultApp";
            this.conEditDefaultApp.Size = new System.Drawing.Size(226, 22);
            this.conEditDefaultApp.Text = "*editSymbolDefaultApp";
            // 
            // ToolStripSeparator2
            // 
            this.ToolStripSeparator2.Name = "ToolStripSeparator2";
            this.ToolStripSeparator2.Size = new System.Drawing.Size(223, 6);
            // 
            // conCopy
            // 
            this.conCopy.Enabled = false;
            this.conCopy.Image = My.Resources.Resources.CopyHS;
            this.conCopy.Name = "conCopy";
            this.conCopy.Size = new System.Drawing.Size(226, 22);
            this.conCopy.Text = "*Copy";
            // 
            // conCut
            // 
            this.conCut.Enabled = false;
            this.conCut.Image = My.Resources.Resources.CutHS;
            this.conCut.Name = "conCut";
            this.conCut.Size = new System.Drawing.Size(226, 22);
            this.conCut.Text = "*Cut";
            // 
            // conPaste
            // 
            this.conPaste.Enabled = false;
            this.conPaste.Image = My.Resources.Resources.PasteHS;
            this.conPaste.Name = "conPaste";
            this.conPaste.Size = new System.Drawing.Size(226, 22);
            this.conPaste.Text = "*Paste";
            // 
            // conDelete
            // 
            this.conDelete.Enabled = false;
            this.conDelete.Image = My.Resources.Resources.Delete;
            this.conDelete.Name = "conDelete";
            this.conDelete.Size = new System.Drawing.Size(226, 22);
            this.conDelete.Text = "*Delete";
            // 
            // ToolStripSeparator1
            // 
            this.ToolStripSeparator1.Name = "ToolStripSeparator1";
            this.ToolStripSeparator1.Size = new System.Drawing.Size(223, 6);
            // 
            // conColor
            // 
            this.conColor.Image = My.Resources.Resources.colorSelection;
            this.conColor.Name = "conColor";
            this.conColor.Size = new System.Drawing.Size(226, 22);
            this.conColor.Text = "*SelectBackColor";
            // 
            // BtnPrintToolStripMenuItem
            // 
            this.BtnPrintToolStripMenuItem.Image = My.Resources.Resources._16_16_Pro_Format;
            this.BtnPrintToolStripMenuItem.Name = "BtnPrintToolStripMenuItem";
            this.BtnPrintToolStripMenuItem.Size = new System.Drawing.Size(226, 22);
            this.BtnPrintToolStripMenuItem.Text = "*btnPrint";
            // 
            // FrmSymbolsCheckSymbolsToolStripMenuItem
            // 
            this.FrmSymbolsCheckSymbolsToolStripMenuItem.Image = My.Resources.Resources.shaperotateclockwise;
            this.FrmSymbolsCheckSymbolsToolStripMenuItem.Name = "FrmSymbolsCheckSymbolsToolStripMenuItem";
            this.FrmSymbolsCheckSymbolsToolStripMenuItem.Size = new System.Drawing.Size(226, 22);
            this.FrmSymbolsCheckSymbolsToolStripMenuItem.Text = "*frmSymbols_CheckSymbols";
            this.FrmSymbolsCheckSymbolsToolStripMenuItem.Visible = false;
            // 
            // BtnSymbolOrdner
            // 
            this.BtnSymbolOrdner.Anchor = (System.Windows.Forms.AnchorStyles)(System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right);
            this.BtnSymbolOrdner.Image = My.Resources.Resources._16x16_0027_Symbolbibliothek_1;
            this.BtnSymbolOrdner.ImageAlign = ContentAlignment.MiddleLeft;
            this.BtnSymbolOrdner.Location = new System.Drawing.Point(564, 493);
            this.BtnSymbolOrdner.Name = "BtnSymbolOrdner";
            this.BtnSymbolOrdner.Size = new System.Drawing.Size(155, 29);
            this.BtnSymbolOrdner.TabIndex = 10;
            this.BtnSymbolOrdner.Text = "*OpenSymbolDirectory";
            this.BtnSymbolOrdner.UseVisualStyleBackColor = true;
            // 
            // frmSymbolManager
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6f, 13f);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.BackColor = Color.FromArgb(222, 222, 222);
            this.ClientSize = new System.Drawing.Size(836, 534);
            this.Controls.Add(this.BtnSymbolOrdner);
            this.Controls.Add(this.btnCALLAROSymbols);
            this.Controls.Add(this.pnlTrash);
            this.Controls.Add(this.splitContainer);
            this.Controls.Add(this.btnOK);
            this.Icon = (Icon)resources.GetObject("$this.Icon");
            this.KeyPreview = true;
            this.MinimumSize = new System.Drawing.Size(640, 430);
            this.Name = "frmSymbolManager";
            this.ShowInTaskbar = false;
            this.Text = "*frmSymbolManager";
            this.grpCALLAROSymbols.ResumeLayout(false);
            this.grpCALLAROSymbols.PerformLayout();
            this.splitCALLAROSymbols.Panel1.ResumeLayout(false);
            this.splitCALLAROSymbols.ResumeLayout(false);
            this.spltCALLARO.Panel1.ResumeLayout(false);
            this.spltCALLARO.Panel2.ResumeLayout(false);
            this.spltCALLARO.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.dgvCALLAROGroups)).EndInit();
            this.grpProjectSymbols.ResumeLayout(false);
            this.splitProjectSymbols.Panel1.ResumeLayout(false);
            this.splitProjectSymbols.ResumeLayout(false);
            this.spltProject.Panel1.ResumeLayout(false);
            this.spltProject.Panel2.ResumeLayout(false);
            this.spltProject.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.dgvProjectGroups)).EndInit();
            this.splitContainer.Panel1.ResumeLayout(false);
            this.splitContainer.Panel2.ResumeLayout(false);
            this.splitContainer.ResumeLayout(false);
            this.conMenu.ResumeLayout(false);
            this.ResumeLayout(false);
        }
    }
}
