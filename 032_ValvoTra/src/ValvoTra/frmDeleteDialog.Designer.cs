using System.ComponentModel;
using System.Diagnostics;
using System.Drawing;
using System.Runtime.CompilerServices;
using System.Windows.Forms;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;

namespace ValvoTra
{
    [DesignerGenerated()]
    public class frmDeleteDialog : Form
    {
        private System.ComponentModel.IContainer components;

        // Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
        [DebuggerNonUserCode()]
        protected override void Dispose(bool disposing)
        {
            try
            {
                if (disposing && components is not null)
                {
                    components.Dispose();
                }
            }
            finally
            {
                base.Dispose(disposing);
            }
        }

        [DebuggerStepThrough()]
        private void InitializeComponent()
        {
            this.lblMsg = new System.Windows.Forms.Label();
            this.picImage = new System.Windows.Forms.PictureBox();
            this.btnDiscard = new System.Windows.Forms.Button();
            this.btnSave = new System.Windows.Forms.Button();
            ((System.ComponentModel.ISupportInitialize)this.picImage).BeginInit();
            this.SuspendLayout();
            //
            //lblMsg
            //
            this.lblMsg.Anchor = AnchorStyles.Top | AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right;
            this.lblMsg.Location = new System.Drawing.Point(56, 12);
            this.lblMsg.Name = "lblMsg";
            this.lblMsg.Size = new System.Drawing.Size(224, 34);
            this.lblMsg.TabIndex = 11;
            this.lblMsg.Text = "Label1";
            //
            //picImage
            //
            this.picImage.Image = ValvoTra.My.Resources.Resources._32x32_Feld_Löschen;
            this.picImage.Location = new System.Drawing.Point(12, 12);
            this.picImage.Name = "picImage";
            this.picImage.Size = new System.Drawing.Size(32, 32);
            this.picImage.TabIndex = 10;
            this.picImage.TabStop = false;
            //
            //btnDiscard
            //
            this.btnDiscard.Anchor = AnchorStyles.Bottom | AnchorStyles.Right;
            this.btnDiscard.DialogResult = DialogResult.No;
            this.btnDiscard.Location = new System.Drawing.Point(178, 68);
            this.btnDiscard.Name = "btnDiscard";
            this.btnDiscard.Size = new System.Drawing.Size(108, 29);
            this.btnDiscard.TabIndex = 2;
            this.btnDiscard.Text = "*No";
            this.btnDiscard.TextImageRelation = TextImageRelation.ImageBeforeText;
            this.btnDiscard.UseVisualStyleBackColor = true;
            //
            //btnSave
            //
            this.btnSave.Anchor = AnchorStyles.Bottom | AnchorStyles.Right;
            this.btnSave.DialogResult = DialogResult.Yes;
            this.btnSave.Location = new System.Drawing.Point(64, 68);
            this.btnSave.Name = "btnSave";
            this.btnSave.Size = new System.Drawing.Size(108, 29);
            this.btnSave.TabIndex = 1;
            this.btnSave.Text = "*Yes";
            this.btnSave.TextImageRelation = TextImageRelation.ImageBeforeText;
            this.btnSave.UseVisualStyleBackColor = true;
            //
            //frmDeleteDialog
            //
            this.AutoScaleDimensions = new System.Drawing.SizeF(6.0f, 13.0f);
            this.AutoScaleMode = AutoScaleMode.Font;
            this.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(222)))), ((int)(((byte)(222)))), ((int)(((byte)(222)))));
            this.ClientSize = new System.Drawing.Size(292, 108);
            this.Controls.Add(this.btnDiscard);
            this.Controls.Add(this.btnSave);
            this.Controls.Add(this.lblMsg);
            this.Controls.Add(this.picImage);
            this.FormBorderStyle = FormBorderStyle.FixedSingle;
            this.MaximizeBox = false;
            this.MaximumSize = new System.Drawing.Size(298, 136);
            this.MinimizeBox = false;
            this.MinimumSize = new System.Drawing.Size(298, 136);
            this.Name = "frmDeleteDialog";
            this.ShowIcon = false;
            this.ShowInTaskbar = false;
            this.StartPosition = FormStartPosition.CenterScreen;
            this.Text = "frmDeleteDialog";
            ((System.ComponentModel.ISupportInitialize)this.picImage).EndInit();
            this.ResumeLayout(false);

        }

        private Label _lblMsg;

        internal virtual Label lblMsg
        {
            get
            {
                return _lblMsg;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _lblMsg = value;
            }
        }

        private PictureBox _picImage;

        internal virtual PictureBox picImage
        {
            get
            {
                return _picImage;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _picImage = value;
            }
        }

        private Button _btnDiscard;

        internal virtual Button btnDiscard
        {
            get
            {
                return _btnDiscard;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _btnDiscard = value;
            }
        }

        private Button _btnSave;

        internal virtual Button btnSave
        {
            get
            {
                return _btnSave;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _btnSave = value;
            }
        }
        public frmDeleteDialog(string msg, DeleteMode mode, string title = "") : base()
        {
            Load += frmDeleteDialog_Load;
            InitializeComponent();
            lblMsg.Text = msg;
            if (title is not null && Operators.CompareString(title, string.Empty, false) != 0)
            {
                Text = title;
            }
            else
            {
                Text = GlobalFile.Language.GetString("*confirmDelete");
            }

            switch (mode)
            {
                case DeleteMode.Field:
                    {
                        picImage.Image = ValvoTra.My.Resources.Resources._32x32_Feld_Löschen;
                        break;
                    }

                case DeleteMode.Picture:
                    {
                        picImage.Image = ValvoTra.My.Resources.Resources.Bild_löschen_32x32;
                        break;
                    }

                case DeleteMode.Container:
                    {
                        picImage.Image = ValvoTra.My.Resources.Resources.Container_löschen_32x32;
                        break;
                    }

                case DeleteMode.Project:
                    {
                        picImage.Image = ValvoTra.My.Resources.Resources.Projekt_löschen;
                        break;
                    }

                case DeleteMode.Symbols:
                    {
                        picImage.Image = ValvoTra.My.Resources.Resources._32x32_Kein_Symbol;
                        break;
                    }
            }
        }

        private void frmDeleteDialog_Load(object sender, System.EventArgs e)
        {
            foreach (Control ctl in Controls)
                ctl.Text = GlobalFile.Language.GetString(ctl.Text);
            btnSave.Text = "&" + btnSave.Text;
            btnDiscard.Text = "&" + btnDiscard.Text;
        }
    }
}
