using System.ComponentModel;
using System.Diagnostics;
using System.Drawing;
using System.Windows.Forms;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;

namespace ValvoTra
{
	[DesignerGenerated()]
	public partial class frmCopy : Form
	{
		// Form überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
		[DebuggerNonUserCode()]
		protected override void Dispose(bool disposing)
		{
			try
			{
				if (disposing && components != null)
				{
					components.Dispose();
				}
			}
			finally
			{
				base.Dispose(disposing);
			}
		}

		// Wird vom Windows Form-Designer benötigt.
		private System.ComponentModel.IContainer components;
		[DebuggerStepThrough()]
		private void InitializeComponent()
		{
                this.btnCopy = new Button();
                this.picSrcPreview = new PictureBox();
                this.picTarPreview = new PictureBox();
                this.grpProject = new GroupBox();
                this.btnSelectProject = new Button();
                this.cmbProject = new ComboBox();
                this.grpSource = new GroupBox();
                this.lstSrcContainer = new ListBox();
                this.grpTarget = new GroupBox();
                this.nudNew = new NumericUpDown();
                this.lstTarContainer = new ListBox();
                this.rdbExisting = new RadioButton();
                this.rdbNew = new RadioButton();
                this.grpPreview = new GroupBox();
                this.Panel1 = new Panel();
                ((System.ComponentModel.ISupportInitialize)this.picSrcPreview).BeginInit();
                ((System.ComponentModel.ISupportInitialize)this.picTarPreview).BeginInit();
                this.grpProject.SuspendLayout();
                this.grpSource.SuspendLayout();
                this.grpTarget.SuspendLayout();
                ((System.ComponentModel.ISupportInitialize)this.nudNew).BeginInit();
                this.grpPreview.SuspendLayout();
                this.Panel1.SuspendLayout();
                this.SuspendLayout();
                // 
                // btnCopy
                // 
                this.btnCopy.Enabled = false;
                this.btnCopy.Image = global::ValvoTra.Properties.Resources.button_rechts;
                this.btnCopy.Location = new Point(272, 60);
                this.btnCopy.Name = "btnCopy";
                this.btnCopy.Size = new Size(41, 206);
                this.btnCopy.TabIndex = 2;
                this.btnCopy.UseVisualStyleBackColor = true;
                // 
                // picSrcPreview
                // 
                this.picSrcPreview.BorderStyle = BorderStyle.Fixed3D;
                this.picSrcPreview.Location = new Point(6, 19);
                this.picSrcPreview.Name = "picSrcPreview";
                this.picSrcPreview.Size = new Size(257, 182);
                this.picSrcPreview.SizeMode = PictureBoxSizeMode.CenterImage;
                this.picSrcPreview.TabIndex = 6;
                this.picSrcPreview.TabStop = false;
                this.picSrcPreview.Visible = false;
                // 
                // picTarPreview
                // 
                this.picTarPreview.BorderStyle = BorderStyle.Fixed3D;
                this.picTarPreview.Location = new Point(322, 19);
                this.picTarPreview.Name = "picTarPreview";
                this.picTarPreview.Size = new Size(265, 182);
                this.picTarPreview.SizeMode = PictureBoxSizeMode.CenterImage;
                this.picTarPreview.TabIndex = 7;
                this.picTarPreview.TabStop = false;
                this.picTarPreview.Visible = false;
                // 
                // grpProject
                // 
                this.grpProject.Controls.Add(this.btnSelectProject);
                this.grpProject.Controls.Add(this.cmbProject);
                this.grpProject.Location = new Point(3, 6);
                this.grpProject.Name = "grpProject";
                this.grpProject.Size = new Size(594, 48);
                this.grpProject.TabIndex = 12;
                this.grpProject.TabStop = false;
                this.grpProject.Text = "*frmCopy_lblProject";
                // 
                // btnSelectProject
                // 
                this.btnSelectProject.Font = new Font("Microsoft Sans Serif", 8.25f, FontStyle.Regular, GraphicsUnit.Point, 0);
                this.btnSelectProject.Location = new Point(550, 20);
                this.btnSelectProject.Name = "btnSelectProject";
                this.btnSelectProject.Size = new Size(37, 20);
                this.btnSelectProject.TabIndex = 11;
                this.btnSelectProject.Text = "...";
                this.btnSelectProject.UseVisualStyleBackColor = true;
                // 
                // cmbProject
                // 
                this.cmbProject.DropDownHeight = 450;
                this.cmbProject.DropDownStyle = ComboBoxStyle.DropDownList;
                this.cmbProject.FormattingEnabled = true;
                this.cmbProject.IntegralHeight = false;
                this.cmbProject.Location = new Point(12, 19);
                this.cmbProject.Name = "cmbProject";
                this.cmbProject.Size = new Size(532, 21);
                this.cmbProject.TabIndex = 10;
                // 
                // grpSource
                // 
                this.grpSource.Controls.Add(this.lstSrcContainer);
                this.grpSource.Location = new Point(3, 60);
                this.grpSource.Name = "grpSource";
                this.grpSource.Size = new Size(263, 211);
                this.grpSource.TabIndex = 13;
                this.grpSource.TabStop = false;
                this.grpSource.Text = "*frmCopy_lblSrc";
                // 
                // lstSrcContainer
                // 
                this.lstSrcContainer.FormattingEnabled = true;
                this.lstSrcContainer.Location = new Point(6, 19);
                this.lstSrcContainer.Name = "lstSrcContainer";
                this.lstSrcContainer.Size = new Size(251, 186);
                this.lstSrcContainer.TabIndex = 4;
                // 
                // grpTarget
                // 
                this.grpTarget.Controls.Add(this.nudNew);
                this.grpTarget.Controls.Add(this.lstTarContainer);
                this.grpTarget.Controls.Add(this.rdbExisting);
                this.grpTarget.Controls.Add(this.rdbNew);
                this.grpTarget.Location = new Point(319, 60);
                this.grpTarget.Name = "grpTarget";
                this.grpTarget.Size = new Size(278, 211);
                this.grpTarget.TabIndex = 14;
                this.grpTarget.TabStop = false;
                this.grpTarget.Text = "*frmCopy_lblTar";
                // 
                // nudNew
                // 
                this.nudNew.Location = new Point(130, 15);
                this.nudNew.Maximum = 9999;
                this.nudNew.Name = "nudNew";
                this.nudNew.Size = new Size(69, 20);
                this.nudNew.TabIndex = 9;
                this.nudNew.TextAlign = HorizontalAlignment.Center;
                // 
                // lstTarContainer
                // 
                this.lstTarContainer.FormattingEnabled = true;
                this.lstTarContainer.Location = new Point(6, 71);
                this.lstTarContainer.Name = "lstTarContainer";
                this.lstTarContainer.Size = new Size(265, 134);
                this.lstTarContainer.TabIndex = 5;
                // 
                // rdbExisting
                // 
                this.rdbExisting.AutoSize = true;
                this.rdbExisting.Location = new Point(6, 48);
                this.rdbExisting.Name = "rdbExisting";
                this.rdbExisting.Size = new Size(123, 17);
                this.rdbExisting.TabIndex = 8;
                this.rdbExisting.TabStop = true;
                this.rdbExisting.Text = "*frmCopy_existingPic";
                this.rdbExisting.UseVisualStyleBackColor = true;
                // 
                // rdbNew
                // 
                this.rdbNew.AutoSize = true;
                this.rdbNew.Location = new Point(6, 18);
                this.rdbNew.Name = "rdbNew";
                this.rdbNew.Size = new Size(108, 17);
                this.rdbNew.TabIndex = 7;
                this.rdbNew.TabStop = true;
                this.rdbNew.Text = "*frmCopy_newPic";
                this.rdbNew.UseVisualStyleBackColor = true;
                // 
                // grpPreview
                // 
                this.grpPreview.Controls.Add(this.picSrcPreview);
                this.grpPreview.Controls.Add(this.picTarPreview);
                this.grpPreview.Location = new Point(3, 277);
                this.grpPreview.Name = "grpPreview";
                this.grpPreview.Size = new Size(594, 210);
                this.grpPreview.TabIndex = 15;
                this.grpPreview.TabStop = false;
                this.grpPreview.Text = "*frmCopy_grpPreview";
                this.grpPreview.Visible = false;
                // 
                // Panel1
                // 
                this.Panel1.Anchor = (AnchorStyles)(((AnchorStyles.Top | AnchorStyles.Bottom) | AnchorStyles.Left) | AnchorStyles.Right);
                this.Panel1.AutoScroll = true;
                this.Panel1.Controls.Add(this.grpProject);
                this.Panel1.Controls.Add(this.grpPreview);
                this.Panel1.Controls.Add(this.btnCopy);
                this.Panel1.Controls.Add(this.grpTarget);
                this.Panel1.Controls.Add(this.grpSource);
                this.Panel1.Location = new Point(1, 0);
                this.Panel1.Name = "Panel1";
                this.Panel1.Size = new Size(608, 495);
                this.Panel1.TabIndex = 16;
                // 
                // frmCopy
                // 
                this.AutoScaleDimensions = new SizeF(6f, 13f);
                this.AutoScaleMode = AutoScaleMode.Font;
                this.AutoSizeMode = AutoSizeMode.GrowAndShrink;
                this.BackColor = Color.FromArgb(222, 222, 222);
                this.ClientSize = new Size(613, 497);
                this.Controls.Add(this.Panel1);
                this.KeyPreview = true;
                this.MinimumSize = new Size(600, 480);
                this.Name = "frmCopy";
                this.Text = "Container";
                ((System.ComponentModel.ISupportInitialize)this.picSrcPreview).EndInit();
                ((System.ComponentModel.ISupportInitialize)this.picTarPreview).EndInit();
                this.grpProject.ResumeLayout(false);
                this.grpSource.ResumeLayout(false);
                this.grpTarget.ResumeLayout(false);
                this.grpTarget.PerformLayout();
                ((System.ComponentModel.ISupportInitialize)this.nudNew).EndInit();
                this.grpPreview.ResumeLayout(false);
                this.Panel1.ResumeLayout(false);
                this.ResumeLayout(false);
            }

        private Button _btnCopy;

        internal Button btnCopy
        {
            get { return _btnCopy; }
            set
            {
                if (_btnCopy != null)
                {
                    _btnCopy.Click -= this.btnCopy_Click;
                    _btnCopy.MouseLeave -= this.btnCopy_MouseLeave;
                    _btnCopy.MouseEnter -= this.btnCopy_MouseEnter;
                }
                _btnCopy = value;
                if (_btnCopy != null)
                {
                    _btnCopy.Click += this.btnCopy_Click;
                    _btnCopy.MouseLeave += this.btnCopy_MouseLeave;
                    _btnCopy.MouseEnter += this.btnCopy_MouseEnter;
                }
            }
        }

        private PictureBox _picSrcPreview;

        internal PictureBox picSrcPreview
        {
            get { return _picSrcPreview; }
            set
            {
                _picSrcPreview = value;
            }
        }

        private PictureBox _picTarPreview;

        internal PictureBox picTarPreview
        {
            get { return _picTarPreview; }
            set
            {
                _picTarPreview = value;
            }
        }

        private GroupBox _grpProject;

        internal GroupBox grpProject
        {
            get { return _grpProject; }
            set
            {
                _grpProject = value;
            }
        }

        private Button _btnSelectProject;

        internal Button btnSelectProject
        {
            get { return _btnSelectProject; }
            set
            {
                if (_btnSelectProject != null)
                {
                    _btnSelectProject.Click -= this.bntSelectProject_Click;
                }
                _btnSelectProject = value;
                if (_btnSelectProject != null)
                {
                    _btnSelectProject.Click += this.bntSelectProject_Click;
                }
            }
        }

        private ComboBox _cmbProject;

        internal ComboBox cmbProject
        {
            get { return _cmbProject; }
            set
            {
                if (_cmbProject != null)
                {
                    _cmbProject.SelectedIndexChanged -= this.cmbProject_SelectedIndexChanged;
                }
                _cmbProject = value;
                if (_cmbProject != null)
                {
                    _cmbProject.SelectedIndexChanged += this.cmbProject_SelectedIndexChanged;
                }
            }
        }

        private GroupBox _grpSource;

        internal GroupBox grpSource
        {
            get { return _grpSource; }
            set
            {
                _grpSource = value;
            }
        }

        private ListBox _lstSrcContainer;

        internal ListBox lstSrcContainer
        {
            get { return _lstSrcContainer; }
            set
            {
                if (_lstSrcContainer != null)
                {
                    _lstSrcContainer.SelectedIndexChanged -= this.lstSrcContainer_SelectedIndexChanged;
                }
                _lstSrcContainer = value;
                if (_lstSrcContainer != null)
                {
                    _lstSrcContainer.SelectedIndexChanged += this.lstSrcContainer_SelectedIndexChanged;
                }
            }
        }

        private GroupBox _grpTarget;

        internal GroupBox grpTarget
        {
            get { return _grpTarget; }
            set
            {
                if (_grpTarget != null)
                {
                    _grpTarget.Enter -= this.grpTarget_Enter;
                }
                _grpTarget = value;
                if (_grpTarget != null)
                {
                    _grpTarget.Enter += this.grpTarget_Enter;
                }
            }
        }

        private ListBox _lstTarContainer;

        internal ListBox lstTarContainer
        {
            get { return _lstTarContainer; }
            set
            {
                if (_lstTarContainer != null)
                {
                    _lstTarContainer.SelectedIndexChanged -= this.lstTarContainer_SelectedIndexChanged;
                }
                _lstTarContainer = value;
                if (_lstTarContainer != null)
                {
                    _lstTarContainer.SelectedIndexChanged += this.lstTarContainer_SelectedIndexChanged;
                }
            }
        }

        private RadioButton _rdbExisting;

        internal RadioButton rdbExisting
        {
            get { return _rdbExisting; }
            set
            {
                _rdbExisting = value;
            }
        }

        private RadioButton _rdbNew;

        internal RadioButton rdbNew
        {
            get { return _rdbNew; }
            set
            {
                if (_rdbNew != null)
                {
                    _rdbNew.CheckedChanged -= this.rdbNew_CheckedChanged;
                }
                _rdbNew = value;
                if (_rdbNew != null)
                {
                    _rdbNew.CheckedChanged += this.rdbNew_CheckedChanged;
                }
            }
        }

        private NumericUpDown _nudNew;

        internal NumericUpDown nudNew
        {
            get { return _nudNew; }
            set
            {
                if (_nudNew != null)
                {
                    _nudNew.Click -= this.nudNew_Click;
                    _nudNew.ValueChanged -= this.nudNew_ValueChanged;
                }
                _nudNew = value;
                if (_nudNew != null)
                {
                    _nudNew.Click += this.nudNew_Click;
                    _nudNew.ValueChanged += this.nudNew_ValueChanged;
                }
            }
        }

        private GroupBox _grpPreview;

        internal GroupBox grpPreview
        {
            get { return _grpPreview; }
            set
            {
                _grpPreview = value;
            }
        }

        private Panel _Panel1;

        internal Panel Panel1
        {
            get { return _Panel1; }
            set
            {
                _Panel1 = value;
            }
        }
    }
}
