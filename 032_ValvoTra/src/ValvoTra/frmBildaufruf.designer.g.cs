namespace ValvoTra
{
    [global::Microsoft.VisualBasic.CompilerServices.DesignerGenerated()]
    public partial class frmBildaufruf : global::System.Windows.Forms.Form
    {

        // Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
        [global::System.Diagnostics.DebuggerNonUserCode()]
        protected override void Dispose(bool disposing)
        {
            try
            {
                if (disposing && components != null)
                    components.Dispose();
            }
            finally
            {
                base.Dispose(disposing);
            }
        }

        // Wird vom Windows Form-Designer benötigt.
        private global::System.ComponentModel.IContainer components;

        [global::System.Diagnostics.DebuggerStepThrough()]
        private void InitializeComponent()
        {
            this.lstPicture = new global::System.Windows.Forms.ListBox();
            this.rdbBildInBild = new global::System.Windows.Forms.RadioButton();
            this.rdbBildnrAbsolut = new global::System.Windows.Forms.RadioButton();
            this.rdbPrevious = new global::System.Windows.Forms.RadioButton();
            this.rdbPictureBack = new global::System.Windows.Forms.RadioButton();
            this.rdbPictureForward = new global::System.Windows.Forms.RadioButton();
            this.SuspendLayout();
            // 
            // lstPicture
            // 
            this.lstPicture.FormattingEnabled = true;
            this.lstPicture.Location = new global::System.Drawing.Point(2, 124);
            this.lstPicture.Name = "lstPicture";
            this.lstPicture.Size = new global::System.Drawing.Size(282, 134);
            this.lstPicture.TabIndex = 3;
            // 
            // rdbBildInBild
            // 
            this.rdbBildInBild.AutoSize = true;
            this.rdbBildInBild.Location = new global::System.Drawing.Point(12, 101);
            this.rdbBildInBild.Name = "rdbBildInBild";
            this.rdbBildInBild.Size = new global::System.Drawing.Size(72, 17);
            this.rdbBildInBild.TabIndex = 7;
            this.rdbBildInBild.TabStop = true;
            this.rdbBildInBild.Text = "*BildInBild";
            this.rdbBildInBild.UseVisualStyleBackColor = true;
            // 
            // rdbBildnrAbsolut
            // 
            this.rdbBildnrAbsolut.AutoSize = true;
            this.rdbBildnrAbsolut.Location = new global::System.Drawing.Point(12, 78);
            this.rdbBildnrAbsolut.Name = "rdbBildnrAbsolut";
            this.rdbBildnrAbsolut.Size = new global::System.Drawing.Size(81, 17);
            this.rdbBildnrAbsolut.TabIndex = 6;
            this.rdbBildnrAbsolut.TabStop = true;
            this.rdbBildnrAbsolut.Text = "*BildAbsolut";
            this.rdbBildnrAbsolut.UseVisualStyleBackColor = true;
            // 
            // rdbPrevious
            // 
            this.rdbPrevious.AutoSize = true;
            this.rdbPrevious.Location = new global::System.Drawing.Point(12, 9);
            this.rdbPrevious.Name = "rdbPrevious";
            this.rdbPrevious.Size = new global::System.Drawing.Size(95, 17);
            this.rdbPrevious.TabIndex = 5;
            this.rdbPrevious.TabStop = true;
            this.rdbPrevious.Text = "*vorherigesBild";
            this.rdbPrevious.UseVisualStyleBackColor = true;
            // 
            // rdbPictureBack
            // 
            this.rdbPictureBack.AutoSize = true;
            this.rdbPictureBack.Location = new global::System.Drawing.Point(12, 32);
            this.rdbPictureBack.Name = "rdbPictureBack";
            this.rdbPictureBack.Size = new global::System.Drawing.Size(109, 17);
            this.rdbPictureBack.TabIndex = 8;
            this.rdbPictureBack.TabStop = true;
            this.rdbPictureBack.Text = "*pictureBackByNr";
            this.rdbPictureBack.UseVisualStyleBackColor = true;
            // 
            // rdbPictureForward
            // 
            this.rdbPictureForward.AutoSize = true;
            this.rdbPictureForward.Location = new global::System.Drawing.Point(12, 55);
            this.rdbPictureForward.Name = "rdbPictureForward";
            this.rdbPictureForward.Size = new global::System.Drawing.Size(122, 17);
            this.rdbPictureForward.TabIndex = 9;
            this.rdbPictureForward.TabStop = true;
            this.rdbPictureForward.Text = "*pictureForwardByNr";
            this.rdbPictureForward.UseVisualStyleBackColor = true;
            // 
            // frmBildaufruf
            // 
            this.AutoScaleDimensions = new global::System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = global::System.Windows.Forms.AutoScaleMode.Font;
            this.BackColor = global::System.Drawing.Color.FromArgb(((int)(((byte)(222)))), ((int)(((byte)(222)))), ((int)(((byte)(222)))));
            this.ClientSize = new global::System.Drawing.Size(287, 260);
            this.Controls.Add(this.rdbPictureForward);
            this.Controls.Add(this.rdbPictureBack);
            this.Controls.Add(this.rdbBildInBild);
            this.Controls.Add(this.rdbBildnrAbsolut);
            this.Controls.Add(this.rdbPrevious);
            this.Controls.Add(this.lstPicture);
            this.FormBorderStyle = global::System.Windows.Forms.FormBorderStyle.FixedToolWindow;
            this.KeyPreview = true;
            this.Name = "frmBildaufruf";
            this.ShowInTaskbar = false;
            this.StartPosition = global::System.Windows.Forms.FormStartPosition.Manual;
            this.Text = "*Bildaufruf";
            this.ResumeLayout(false);
            this.PerformLayout();

        }

        internal virtual global::System.Windows.Forms.ListBox lstPicture
        {
            get
            {
                return this._lstPicture;
            }

            [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                global::System.EventHandler value2 = new global::System.EventHandler(lstPicture_Click);
                if (_lstPicture != null)
                {
                    _lstPicture.Click -= value2;
                }
                _lstPicture = value;
                if (_lstPicture != null)
                {
                    _lstPicture.Click += value2;
                }
            }
        }
        private global::System.Windows.Forms.ListBox _lstPicture;

        internal virtual global::System.Windows.Forms.RadioButton rdbBildInBild
        {
            get
            {
                return this._rdbBildInBild;
            }

            [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                global::System.EventHandler value2 = new global::System.EventHandler(rdbBildInBild_Click);
                if (_rdbBildInBild != null)
                {
                    _rdbBildInBild.Click -= value2;
                }
                _rdbBildInBild = value;
                if (_rdbBildInBild != null)
                {
                    _rdbBildInBild.Click += value2;
                }
            }
        }
        private global::System.Windows.Forms.RadioButton _rdbBildInBild;

        internal virtual global::System.Windows.Forms.RadioButton rdbBildnrAbsolut
        {
            get
            {
                return this._rdbBildnrAbsolut;
            }

            [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                global::System.EventHandler value2 = new global::System.EventHandler(rdbBildnrAbsolut_Click);
                if (_rdbBildnrAbsolut != null)
                {
                    _rdbBildnrAbsolut.Click -= value2;
                }
                _rdbBildnrAbsolut = value;
                if (_rdbBildnrAbsolut != null)
                {
                    _rdbBildnrAbsolut.Click += value2;
                }
            }
        }
        private global::System.Windows.Forms.RadioButton _rdbBildnrAbsolut;

        internal virtual global::System.Windows.Forms.RadioButton rdbPrevious
        {
            get
            {
                return this._rdbPrevious;
            }

            [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                global::System.Windows.Forms.MouseEventHandler value2 = new global::System.Windows.Forms.MouseEventHandler(rdbPrevious_MouseClick);
                if (_rdbPrevious != null)
                {
                    _rdbPrevious.MouseClick -= value2;
                }
                _rdbPrevious = value;
                if (_rdbPrevious != null)
                {
                    _rdbPrevious.MouseClick += value2;
                }
            }
        }
        private global::System.Windows.Forms.RadioButton _rdbPrevious;

        internal virtual global::System.Windows.Forms.RadioButton rdbPictureBack
        {
            get
            {
                return this._rdbPictureBack;
            }

            [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                global::System.Windows.Forms.MouseEventHandler value2 = new global::System.Windows.Forms.MouseEventHandler(rdbPictureBack_MouseClick);
                if (_rdbPictureBack != null)
                {
                    _rdbPictureBack.MouseClick -= value2;
                }
                _rdbPictureBack = value;
                if (_rdbPictureBack != null)
                {
                    _rdbPictureBack.MouseClick += value2;
                }
            }
        }
        private global::System.Windows.Forms.RadioButton _rdbPictureBack;

        internal virtual global::System.Windows.Forms.RadioButton rdbPictureForward
        {
            get
            {
                return this._rdbPictureForward;
            }

            [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                global::System.Windows.Forms.MouseEventHandler value2 = new global::System.Windows.Forms.MouseEventHandler(rdbPictureForward_MouseClick);
                if (_rdbPictureForward != null)
                {
                    _rdbPictureForward.MouseClick -= value2;
                }
                _rdbPictureForward = value;
                if (_rdbPictureForward != null)
                {
                    _rdbPictureForward.MouseClick += value2;
                }
            }
        }

        private global::System.Windows.Forms.RadioButton _rdbPictureForward;
    }
}
