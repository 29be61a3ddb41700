using System;
using System.ComponentModel;
using System.Data;
using System.Diagnostics;
using System.Drawing;
using System.IO;
using System.Runtime.CompilerServices;
using System.Windows.Forms;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using ValvoTra.My.Resources;

namespace ValvoTra
{
	[DesignerGenerated]
	public class frmContainerPreview : Form
	{
		private IContainer components;
		[AccessedThroughProperty("btnClose")]
		private Button _btnClose;
		[AccessedThroughProperty("btnOK")]
		private Button _btnOK;
		[AccessedThroughProperty("grpContainerList")]
		private GroupBox _grpContainerList;
		[AccessedThroughProperty("grpPreview")]
		private GroupBox _grpPreview;
		[AccessedThroughProperty("picPreview")]
		private PictureBox _picPreview;
		[AccessedThroughProperty("dgvContainerList")]
		private DataGridView _dgvContainerList;
		[AccessedThroughProperty("clmMakro")]
		private DataGridViewTextBoxColumn _clmMakro;
		[AccessedThroughProperty("DataGridViewTextBoxColumn1")]
		private DataGridViewTextBoxColumn _DataGridViewTextBoxColumn1;
		[AccessedThroughProperty("btnDeleteContainer")]
		private Button _btnDeleteContainer;
		private bool _ChangeFlagBefore;
		private DataGridViewCellStyle _MouseOverCellStyle;
		private FrmBild _ParentPicture;
		private MakroDialogMode _DialogMode;
		[DebuggerNonUserCode]
		protected override void Dispose(bool disposing)
		{
			try
			{
				if (disposing && this.components != null)
				{
					this.components.Dispose();
				}
			}
			finally
			{
				base.Dispose(disposing);
			}
		}
		[DebuggerStepThrough]
		private void InitializeComponent()
		{
			DataGridViewCellStyle dataGridViewCellStyle = new DataGridViewCellStyle();
			this.btnClose = new Button();
			this.btnOK = new Button();
			this.grpContainerList = new GroupBox();
			this.dgvContainerList = new DataGridView();
			this.grpPreview = new GroupBox();
			this.picPreview = new PictureBox();
			this.btnDeleteContainer = new Button();
			this.DataGridViewTextBoxColumn1 = new DataGridViewTextBoxColumn();
			this.clmMakro = new DataGridViewTextBoxColumn();
			this.grpContainerList.SuspendLayout();
			((ISupportInitialize)this.dgvContainerList).BeginInit();
			this.grpPreview.SuspendLayout();
			((ISupportInitialize)this.picPreview).BeginInit();
			this.SuspendLayout();
			this.btnClose.Anchor = (AnchorStyles.Bottom | AnchorStyles.Right);
			this.btnClose.DialogResult = DialogResult.Cancel;
			this.btnClose.Location = new Point(342, 335);
			this.btnClose.Name = "btnClose";
			this.btnClose.Size = new Size(108, 29);
			this.btnClose.TabIndex = 6;
			this.btnClose.Text = "*btnClose";
			this.btnClose.TextImageRelation = TextImageRelation.ImageBeforeText;
			this.btnClose.UseVisualStyleBackColor = true;
			this.btnOK.Anchor = (AnchorStyles.Bottom | AnchorStyles.Right);
			this.btnOK.DialogResult = DialogResult.OK;
			this.btnOK.Image = Resources.plus;
			this.btnOK.Location = new Point(228, 335);
			this.btnOK.Name = "btnOK";
			this.btnOK.Size = new Size(108, 29);
			this.btnOK.TabIndex = 5;
			this.btnOK.Text = "*frmMakroPreview_btnInsert";
			this.btnOK.TextAlign = ContentAlignment.MiddleRight;
			this.btnOK.TextImageRelation = TextImageRelation.ImageBeforeText;
			this.btnOK.UseVisualStyleBackColor = true;
			this.grpContainerList.Anchor = (AnchorStyles.Top | AnchorStyles.Bottom | AnchorStyles.Left);
			this.grpContainerList.Controls.Add(this.dgvContainerList);
			this.grpContainerList.Location = new Point(0, 5);
			this.grpContainerList.Name = "grpContainerList";
			this.grpContainerList.Size = new Size(159, 324);
			this.grpContainerList.TabIndex = 7;
			this.grpContainerList.TabStop = false;
			this.grpContainerList.Text = "*frmContainerPreview_grpContainerList";
			this.dgvContainerList.AllowUserToAddRows = false;
			this.dgvContainerList.AllowUserToDeleteRows = false;
			this.dgvContainerList.AllowUserToResizeColumns = false;
			this.dgvContainerList.AllowUserToResizeRows = false;
			this.dgvContainerList.Anchor = (AnchorStyles.Top | AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right);
			this.dgvContainerList.BackgroundColor = Color.White;
			this.dgvContainerList.ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.AutoSize;
			this.dgvContainerList.ColumnHeadersVisible = false;
			this.dgvContainerList.Columns.AddRange(new DataGridViewColumn[] { this.clmMakro });
			dataGridViewCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft;
			dataGridViewCellStyle.BackColor = SystemColors.Window;
			dataGridViewCellStyle.Font = new Font("Microsoft Sans Serif", 8.25f, FontStyle.Regular, GraphicsUnit.Point, 0);
			dataGridViewCellStyle.ForeColor = SystemColors.ControlText;
			dataGridViewCellStyle.SelectionBackColor = Color.FromArgb(0, 114, 188);
			dataGridViewCellStyle.SelectionForeColor = SystemColors.HighlightText;
			dataGridViewCellStyle.WrapMode = DataGridViewTriState.False;
			this.dgvContainerList.DefaultCellStyle = dataGridViewCellStyle;
			this.dgvContainerList.Location = new Point(2, 19);
			this.dgvContainerList.MultiSelect = false;
			this.dgvContainerList.Name = "dgvContainerList";
			this.dgvContainerList.RowHeadersVisible = false;
			this.dgvContainerList.SelectionMode = DataGridViewSelectionMode.FullRowSelect;
			this.dgvContainerList.Size = new Size(151, 299);
			this.dgvContainerList.StandardTab = true;
			this.dgvContainerList.TabIndex = 0;
			this.grpPreview.Anchor = (AnchorStyles.Top | AnchorStyles.Bottom | AnchorStyles.Right);
			this.grpPreview.Controls.Add(this.picPreview);
			this.grpPreview.Location = new Point(159, 5);
			this.grpPreview.Name = "grpPreview";
			this.grpPreview.Size = new Size(291, 324);
			this.grpPreview.TabIndex = 8;
			this.grpPreview.TabStop = false;
			this.grpPreview.Text = "*frmContainerPreview_grpPreview";
			this.picPreview.Anchor = (AnchorStyles.Top | AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right);
			this.picPreview.BackgroundImageLayout = ImageLayout.Center;
			this.picPreview.Location = new Point(6, 19);
			this.picPreview.Name = "picPreview";
			this.picPreview.Size = new Size(272, 297);
			this.picPreview.TabIndex = 0;
			this.picPreview.TabStop = false;
			this.btnDeleteContainer.Anchor = (AnchorStyles.Bottom | AnchorStyles.Right);
			this.btnDeleteContainer.Image = Resources._24_em_cross;
			this.btnDeleteContainer.Location = new Point(228, 335);
			this.btnDeleteContainer.Name = "btnDeleteContainer";
			this.btnDeleteContainer.Size = new Size(108, 29);
			this.btnDeleteContainer.TabIndex = 9;
			this.btnDeleteContainer.Text = "*Picture_Delete";
			this.btnDeleteContainer.TextAlign = ContentAlignment.MiddleRight;
			this.btnDeleteContainer.TextImageRelation = TextImageRelation.ImageBeforeText;
			this.btnDeleteContainer.UseVisualStyleBackColor = true;
			this.DataGridViewTextBoxColumn1.AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill;
			this.DataGridViewTextBoxColumn1.HeaderText = "*frmMakroPreview_clmMakro";
			this.DataGridViewTextBoxColumn1.Name = "DataGridViewTextBoxColumn1";
			this.DataGridViewTextBoxColumn1.ReadOnly = true;
			this.DataGridViewTextBoxColumn1.Resizable = DataGridViewTriState.False;
			this.clmMakro.AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill;
			this.clmMakro.HeaderText = "*frmMakroPreview_clmMakro";
			this.clmMakro.Name = "clmMakro";
			this.clmMakro.ReadOnly = true;
			this.clmMakro.Resizable = DataGridViewTriState.False;
			this.AutoScaleDimensions = new SizeF(6f, 13f);
			this.AutoScaleMode = AutoScaleMode.Font;
			this.BackColor = Color.FromArgb(222, 222, 222);
			base.ClientSize = new Size(458, 370);
			this.Controls.Add(this.btnDeleteContainer);
			this.Controls.Add(this.grpPreview);
			this.Controls.Add(this.grpContainerList);
			this.Controls.Add(this.btnClose);
			this.Controls.Add(this.btnOK);
			base.KeyPreview = true;
			base.MinimizeBox = false;
			base.MinimumSize = new Size(395, 272);
			base.Name = "frmContainerPreview";
			base.ShowInTaskbar = false;
			base.StartPosition = FormStartPosition.Manual;
			this.Text = "*frmContainerPreview";
			this.grpContainerList.ResumeLayout(false);
			((ISupportInitialize)this.dgvContainerList).EndInit();
			this.grpPreview.ResumeLayout(false);
			((ISupportInitialize)this.picPreview).EndInit();
			this.ResumeLayout(false);
		}

		internal virtual Button btnClose
		{
			get
			{
				return this._btnClose;
			}
			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				EventHandler value2 = new EventHandler(this.btnCancel_Click);
				if (this._btnClose != null)
				{
					this._btnClose.Click -= value2;
				}
				this._btnClose = value;
				if (this._btnClose != null)
				{
					this._btnClose.Click += value2;
				}
			}
		}

		internal virtual Button btnOK
		{
			get
			{
				return this._btnOK;
			}
			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				EventHandler value2 = new EventHandler(this.btnOK_Click);
				if (this._btnOK != null)
				{
					this._btnOK.Click -= value2;
				}
				this._btnOK = value;
				if (this._btnOK != null)
				{
					this._btnOK.Click += value2;
				}
			}
		}

		internal virtual GroupBox grpContainerList
		{
			get
			{
				return this._grpContainerList;
			}
			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				this._grpContainerList = value;
			}
		}

		internal virtual GroupBox grpPreview
		{
			get
			{
				return this._grpPreview;
			}
			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				this._grpPreview = value;
			}
		}

		internal virtual PictureBox picPreview
		{
			get
			{
				return this._picPreview;
			}
			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				EventHandler value2 = new EventHandler(this.picPreview_SizeChanged);
				if (this._picPreview != null)
				{
					this._picPreview.SizeChanged -= value2;
				}
				this._picPreview = value;
				if (this._picPreview != null)
				{
					this._picPreview.SizeChanged += value2;
				}
			}
		}

		internal virtual DataGridView dgvContainerList
		{
			get
			{
				return this._dgvContainerList;
			}
			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				DataGridViewCellEventHandler value2 = new DataGridViewCellEventHandler(this.dgvFields_CellMouseLeave);
				DataGridViewCellEventHandler value3 = new DataGridViewCellEventHandler(this.dgvFields_CellMouseEnter);
				if (this._dgvContainerList != null)
				{
					this._dgvContainerList.CellMouseLeave -= value2;
					this._dgvContainerList.CellMouseEnter -= value3;
				}
				this._dgvContainerList = value;
				if (this._dgvContainerList != null)
				{
					this._dgvContainerList.CellMouseLeave += value2;
					this._dgvContainerList.CellMouseEnter += value3;
				}
			}
		}

		internal virtual DataGridViewTextBoxColumn clmMakro
		{
			get
			{
				return this._clmMakro;
			}
			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				this._clmMakro = value;
			}
		}

		internal virtual DataGridViewTextBoxColumn DataGridViewTextBoxColumn1
		{
			get
			{
				return this._DataGridViewTextBoxColumn1;
			}
			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				this._DataGridViewTextBoxColumn1 = value;
			}
		}

		internal virtual Button btnDeleteContainer
		{
			get
			{
				return this._btnDeleteContainer;
			}
			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				EventHandler value2 = new EventHandler(this.btnDeleteContainer_Click);
				if (this._btnDeleteContainer != null)
				{
					this._btnDeleteContainer.Click -= value2;
				}
				this._btnDeleteContainer = value;
				if (this._btnDeleteContainer != null)
				{
					this._btnDeleteContainer.Click += value2;
				}
			}
		}

		private void frmMakroPreview_FormClosing(object sender, FormClosingEventArgs e)
		{
			GlobalFile.SaveFormState(this, "");
			GlobalFile.SetChangeFlag(this._ChangeFlagBefore);
		}

		private void frmContainerPreview_KeyUp(object sender, KeyEventArgs e)
		{
			Keys keyCode = e.KeyCode;
			if (keyCode == Keys.Escape)
			{
				e.Handled = true;
				this.btnClose.PerformClick();
				return;
			}
			if (keyCode != Keys.Return)
			{
				return;
			}
			e.Handled = true;
			switch (this._DialogMode)
			{
			case MakroDialogMode.LoadMakro:
				this.btnOK.PerformClick();
				return;
			case MakroDialogMode.DeleteMakro:
				this.btnDeleteContainer.PerformClick();
				return;
			default:
				return;
			}
		}

		private void frmContainerPreview_Load(object sender, EventArgs e)
		{
			GlobalFile.LoadFormState(this, "");
			switch (this._DialogMode)
			{
			case MakroDialogMode.LoadMakro:
				base.Icon = Icon.FromHandle(Resources.Container_Neu_16_16.GetHicon());
				break;
			case MakroDialogMode.DeleteMakro:
				base.Icon = Icon.FromHandle(Resources.Container_Löschen_16_16.GetHicon());
				break;
			default:
				base.ShowIcon = false;
				break;
			}
			foreach (object item in this.Controls)
			{
				Control control = (Control)item;
				control.Text = GlobalFile.Language.GetString(control.Text);
			}
			this._ChangeFlagBefore = GlobalFile.ChangeFlag();
			this._MouseOverCellStyle = new DataGridViewCellStyle();
			this._MouseOverCellStyle.BackColor = Color.FromArgb(255, 123, 180, 217);
			if ((GlobalFile.frmMain0.currentPicture != null))
			{
				this.btnOK.Enabled = true;
			}
			else
			{
				this.btnOK.Enabled = false;
			}
			this.FillContainerList();
			this.dgvContainerList.CurrentCellChanged += new EventHandler(this.dgvContainerList_CurrentCellChanged);
		}

		private bool HasSelectedContainer()
		{
			return this.dgvContainerList.CurrentCell != null
				&& this.dgvContainerList[0, this.dgvContainerList.CurrentCell.RowIndex] != null
				&& this.dgvContainerList[0, this.dgvContainerList.CurrentCell.RowIndex].Tag != null
				&& this.dgvContainerList[0, this.dgvContainerList.CurrentCell.RowIndex].Tag is int;
		}

		private int SelectedContainer()
		{
			return Conversions.ToInteger(this.dgvContainerList[0, this.dgvContainerList.CurrentCell.RowIndex].Tag);
		}

		private void FillContainerList()
		{
			checked
			{
				try
				{
					for (int i = 0; i <= GlobalFile.glbProject.ContainerNames.Length - 1; i++)
					{
						string path = GlobalFile.glbProject.Path;
						string number = Strings.Format(i, "000");
						if (!File.Exists(path + "/CntrV" + number + ".bmp") && !File.Exists(path + "/tmpImg/CntrV" + number + ".bmp"))
						{
							continue;
						}
						string text;
						if (Operators.CompareString(GlobalFile.glbProject.ContainerNames[i], "", false) != 0)
						{
							text = number + " - " + GlobalFile.glbProject.ContainerNames[i];
						}
						else
						{
							text = "[" + GlobalFile.Language.GetString("*Container_Generell") + " " + number + "]";
						}
						this.dgvContainerList.Rows.Add();
						this.dgvContainerList[0, this.dgvContainerList.RowCount - 1].Value = text;
						this.dgvContainerList[0, this.dgvContainerList.RowCount - 1].Tag = i;
					}
					if (this.HasSelectedContainer())
					{
						this.ShowContainerPreview(this.SelectedContainer());
					}
				}
				catch (Exception ex)
				{
					ProjectData.SetProjectError(ex);
					Exception ex2 = ex;
					GlobalFile.WriteToErrorLog(ex2.ToString());
					ProjectData.ClearProjectError();
				}
			}
		}

		private void ShowContainerPreview(int nr)
		{
			try
			{
				string path = Path.Combine(GlobalFile.glbProject.Path, "CntrV" + Strings.Format(nr, "000") + ".bmp");
				if (!File.Exists(path))
				{
					path = Path.Combine(Path.Combine(GlobalFile.glbProject.Path, "tmpImg"), "CntrV" + Strings.Format(nr, "000") + ".bmp");
				}
				if (File.Exists(path))
				{
					FileStream stream = File.OpenRead(path);
					Image image = Image.FromStream(stream);
					this.picPreview.BackgroundImage = new Bitmap(image);
					image.Dispose();
					stream.Close();
					stream.Dispose();
				}
				this.UpdatePreviewLayout();
			}
			catch (Exception ex)
			{
				ProjectData.SetProjectError(ex);
				Exception ex2 = ex;
				GlobalFile.WriteToErrorLog(ex2.ToString());
				ProjectData.ClearProjectError();
			}
		}

		private void UpdatePreviewLayout()
		{
			if (this.picPreview.BackgroundImage == null)
			{
				return;
			}
			if (this.picPreview.BackgroundImage.Width > this.picPreview.Width || this.picPreview.BackgroundImage.Height > this.picPreview.Height)
			{
				this.picPreview.BackgroundImageLayout = ImageLayout.Zoom;
			}
			else
			{
				this.picPreview.BackgroundImageLayout = ImageLayout.Center;
			}
		}

		private void dgvContainerList_CurrentCellChanged(object sender, EventArgs e)
		{
			if (this.HasSelectedContainer())
			{
				this.ShowContainerPreview(this.SelectedContainer());
			}
		}

		private void picPreview_SizeChanged(object sender, EventArgs e)
		{
			this.UpdatePreviewLayout();
		}

		private void dgvFields_CellMouseEnter(object sender, DataGridViewCellEventArgs e)
		{
			if (e.RowIndex > -1 && e.ColumnIndex > -1)
			{
				((DataGridView)sender).Rows[e.RowIndex].DefaultCellStyle = this._MouseOverCellStyle;
			}
		}

		private void dgvFields_CellMouseLeave(object sender, DataGridViewCellEventArgs e)
		{
			if (e.RowIndex > -1 && e.ColumnIndex > -1)
			{
				DataGridView grid = (DataGridView)sender;
				grid.Rows[e.RowIndex].DefaultCellStyle = grid.DefaultCellStyle;
			}
		}

		private void btnOK_Click(object sender, EventArgs e)
		{
			int num = -1;
			if (this.HasSelectedContainer())
			{
				num = this.SelectedContainer();
			}
			if (num < 0)
			{
				return;
			}
			if (this._ParentPicture != null)
			{
				this._ParentPicture.loadContainer(num);
			}
			else if ((GlobalFile.frmMain0.currentPicture != null))
			{
				GlobalFile.frmMain0.currentPicture.loadContainer(num);
			}
			this.Close();
		}

		private void btnCancel_Click(object sender, EventArgs e)
		{
			this.Close();
		}

		private void DeleteContainer(string nr)
		{
			try
			{
				ContainerData.deleteData(Conversions.ToInteger(nr), true);
				if (this.HasSelectedContainer())
				{
					this.ShowContainerPreview(this.SelectedContainer());
				}
			}
			catch (Exception ex)
			{
				ProjectData.SetProjectError(ex);
				Exception ex2 = ex;
				GlobalFile.WriteToErrorLog(ex2.ToString());
				ProjectData.ClearProjectError();
			}
		}

		public frmContainerPreview(FrmBild pic, MakroDialogMode mode)
		{
			this.KeyUp += new KeyEventHandler(this.frmContainerPreview_KeyUp);
			base.Load += new EventHandler(this.frmContainerPreview_Load);
			base.Resize += new EventHandler(this.frmContainerPreview_Resize);
			base.FormClosing += new FormClosingEventHandler(this.frmMakroPreview_FormClosing);
			this.InitializeComponent();
			this._ParentPicture = pic;
			this._DialogMode = mode;
			switch (mode)
			{
			case MakroDialogMode.LoadMakro:
				this.Text = GlobalFile.Language.GetString("*Picture_InsertContainer");
				this.btnOK.Enabled = true;
				this.btnOK.Visible = true;
				this.btnOK.BringToFront();
				this.btnDeleteContainer.Enabled = false;
				this.btnDeleteContainer.Visible = false;
				this.btnDeleteContainer.SendToBack();
				return;
			case MakroDialogMode.DeleteMakro:
				this.Text = GlobalFile.Language.GetString("*frmContainerPreview_DeleteContainer");
				this.btnOK.Enabled = false;
				this.btnOK.Visible = false;
				this.btnOK.SendToBack();
				this.btnDeleteContainer.Enabled = true;
				this.btnDeleteContainer.Visible = true;
				this.btnDeleteContainer.BringToFront();
				return;
			default:
				return;
			}
		}

		private void btnDeleteContainer_Click(object sender, EventArgs e)
		{
			if (!this.HasSelectedContainer())
			{
				return;
			}
			this.DeleteContainer(Conversions.ToString(this.SelectedContainer()));
			this.dgvContainerList.Rows.Clear();
			this.FillContainerList();
		}

		private void frmContainerPreview_Resize(object sender, EventArgs e)
		{
			int num = base.Width / 3;
			this.grpContainerList.Width = checked(num - 1);
			this.grpPreview.Left = checked(num + 1);
			this.grpPreview.Width = checked(num * 2 - 20);
		}
	}
}
