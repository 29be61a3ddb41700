using System;
using System.Diagnostics;
using System.Drawing;
using System.Runtime.CompilerServices;
using System.Windows.Forms;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
namespace ValvoTra
{
    [Microsoft.VisualBasic.CompilerServices.DesignerGenerated()]
    public partial class frmVDF_Vorgabe : System.Windows.Forms.Form
    {

        // Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
        [System.Diagnostics.DebuggerNonUserCode()]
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

        // HINWEIS: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
        // Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
        // Das Bearbeiten mit dem Code-Editor ist nicht möglich.
        [System.Diagnostics.DebuggerStepThrough()]
        private void InitializeComponent()
        {
            this.grpBase = new System.Windows.Forms.GroupBox();
            this.rdbBin = new System.Windows.Forms.RadioButton();
            this.rdbHex = new System.Windows.Forms.RadioButton();
            this.rdbDez = new System.Windows.Forms.RadioButton();
            this.grpByteOrder = new System.Windows.Forms.GroupBox();
            this.rdbHigh_Low = new System.Windows.Forms.RadioButton();
            this.rdbLow_High = new System.Windows.Forms.RadioButton();
            this.grpDataType = new System.Windows.Forms.GroupBox();
            this.rdbWord = new System.Windows.Forms.RadioButton();
            this.rdbString = new System.Windows.Forms.RadioButton();
            this.rdbReal = new System.Windows.Forms.RadioButton();
            this.rdbDInt = new System.Windows.Forms.RadioButton();
            this.rdbInt = new System.Windows.Forms.RadioButton();
            this.rdbByte = new System.Windows.Forms.RadioButton();
            this.rdbBool = new System.Windows.Forms.RadioButton();
            this.btnOK = new System.Windows.Forms.Button();
            this.btnCancel = new System.Windows.Forms.Button();
            this.GroupBox1 = new System.Windows.Forms.GroupBox();
            this.txtVorgabe = new System.Windows.Forms.TextBox();
            this.lblCharCount = new System.Windows.Forms.Label();
            this.grpBase.SuspendLayout();
            this.grpByteOrder.SuspendLayout();
            this.grpDataType.SuspendLayout();
            this.GroupBox1.SuspendLayout();
            this.SuspendLayout();
            // 
            // grpBase
            // 
            this.grpBase.Controls.Add(this.rdbBin);
            this.grpBase.Controls.Add(this.rdbHex);
            this.grpBase.Controls.Add(this.rdbDez);
            this.grpBase.Location = new System.Drawing.Point(9, 8);
            this.grpBase.Name = "grpBase";
            this.grpBase.Size = new System.Drawing.Size(103, 86);
            this.grpBase.TabIndex = 0;
            this.grpBase.TabStop = false;
            this.grpBase.Text = "*frmVDF_Vorgabe_grpBase";
            // 
            // rdbBin
            // 
            this.rdbBin.AutoSize = true;
            this.rdbBin.Location = new System.Drawing.Point(12, 63);
            this.rdbBin.Name = "rdbBin";
            this.rdbBin.Size = new System.Drawing.Size(146, 17);
            this.rdbBin.TabIndex = 2;
            this.rdbBin.Text = "*frmVDF_Vorgabe_rdbBin";
            this.rdbBin.UseVisualStyleBackColor = true;
            // 
            // rdbHex
            // 
            this.rdbHex.AutoSize = true;
            this.rdbHex.Location = new System.Drawing.Point(12, 19);
            this.rdbHex.Name = "rdbHex";
            this.rdbHex.Size = new System.Drawing.Size(150, 17);
            this.rdbHex.TabIndex = 1;
            this.rdbHex.Text = "*frmVDF_Vorgabe_rdbHex";
            this.rdbHex.UseVisualStyleBackColor = true;
            // 
            // rdbDez
            // 
            this.rdbDez.AutoSize = true;
            this.rdbDez.Checked = true;
            this.rdbDez.Location = new System.Drawing.Point(12, 42);
            this.rdbDez.Name = "rdbDez";
            this.rdbDez.Size = new System.Drawing.Size(150, 17);
            this.rdbDez.TabIndex = 0;
            this.rdbDez.TabStop = true;
            this.rdbDez.Text = "*frmVDF_Vorgabe_rdbDez";
            this.rdbDez.UseVisualStyleBackColor = true;
            // 
            // grpByteOrder
            // 
            this.grpByteOrder.Controls.Add(this.rdbHigh_Low);
            this.grpByteOrder.Controls.Add(this.rdbLow_High);
            this.grpByteOrder.Enabled = false;
            this.grpByteOrder.Location = new System.Drawing.Point(9, 100);
            this.grpByteOrder.Name = "grpByteOrder";
            this.grpByteOrder.Size = new System.Drawing.Size(104, 90);
            this.grpByteOrder.TabIndex = 1;
            this.grpByteOrder.TabStop = false;
            this.grpByteOrder.Text = "*frmVDF_Vorgabe_grpByteOrder";
            // 
            // rdbHigh_Low
            // 
            this.rdbHigh_Low.AutoSize = true;
            this.rdbHigh_Low.Location = new System.Drawing.Point(12, 42);
            this.rdbHigh_Low.Name = "rdbHigh_Low";
            this.rdbHigh_Low.Size = new System.Drawing.Size(179, 17);
            this.rdbHigh_Low.TabIndex = 8;
            this.rdbHigh_Low.Text = "*frmVDF_Vorgabe_rdbHigh_Low";
            this.rdbHigh_Low.UseVisualStyleBackColor = true;
            // 
            // rdbLow_High
            // 
            this.rdbLow_High.AutoSize = true;
            this.rdbLow_High.Checked = true;
            this.rdbLow_High.Location = new System.Drawing.Point(12, 19);
            this.rdbLow_High.Name = "rdbLow_High";
            this.rdbLow_High.Size = new System.Drawing.Size(179, 17);
            this.rdbLow_High.TabIndex = 7;
            this.rdbLow_High.TabStop = true;
            this.rdbLow_High.Text = "*frmVDF_Vorgabe_rdbLow_High";
            this.rdbLow_High.UseVisualStyleBackColor = true;
            // 
            // grpDataType
            // 
            this.grpDataType.Controls.Add(this.rdbWord);
            this.grpDataType.Controls.Add(this.rdbString);
            this.grpDataType.Controls.Add(this.rdbReal);
            this.grpDataType.Controls.Add(this.rdbDInt);
            this.grpDataType.Controls.Add(this.rdbInt);
            this.grpDataType.Controls.Add(this.rdbByte);
            this.grpDataType.Controls.Add(this.rdbBool);
            this.grpDataType.Location = new System.Drawing.Point(123, 8);
            this.grpDataType.Name = "grpDataType";
            this.grpDataType.Size = new System.Drawing.Size(105, 182);
            this.grpDataType.TabIndex = 2;
            this.grpDataType.TabStop = false;
            this.grpDataType.Text = "*frmVDF_Vorgabe_grpDataType";
            // 
            // rdbWord
            // 
            this.rdbWord.AutoSize = true;
            this.rdbWord.Location = new System.Drawing.Point(12, 157);
            this.rdbWord.Name = "rdbWord";
            this.rdbWord.Size = new System.Drawing.Size(157, 17);
            this.rdbWord.TabIndex = 7;
            this.rdbWord.Text = "*frmVDF_Vorgabe_rdbWord";
            this.rdbWord.UseVisualStyleBackColor = true;
            // 
            // rdbString
            // 
            this.rdbString.AutoSize = true;
            this.rdbString.Location = new System.Drawing.Point(12, 134);
            this.rdbString.Name = "rdbString";
            this.rdbString.Size = new System.Drawing.Size(158, 17);
            this.rdbString.TabIndex = 6;
            this.rdbString.Text = "*frmVDF_Vorgabe_rdbString";
            this.rdbString.UseVisualStyleBackColor = true;
            // 
            // rdbReal
            // 
            this.rdbReal.AutoSize = true;
            this.rdbReal.Location = new System.Drawing.Point(12, 111);
            this.rdbReal.Name = "rdbReal";
            this.rdbReal.Size = new System.Drawing.Size(153, 17);
            this.rdbReal.TabIndex = 5;
            this.rdbReal.Text = "*frmVDF_Vorgabe_rdbReal";
            this.rdbReal.UseVisualStyleBackColor = true;
            // 
            // rdbDInt
            // 
            this.rdbDInt.AutoSize = true;
            this.rdbDInt.Location = new System.Drawing.Point(12, 88);
            this.rdbDInt.Name = "rdbDInt";
            this.rdbDInt.Size = new System.Drawing.Size(151, 17);
            this.rdbDInt.TabIndex = 4;
            this.rdbDInt.Text = "*frmVDF_Vorgabe_rdbDInt";
            this.rdbDInt.UseVisualStyleBackColor = true;
            // 
            // rdbInt
            // 
            this.rdbInt.AutoSize = true;
            this.rdbInt.Location = new System.Drawing.Point(12, 65);
            this.rdbInt.Name = "rdbInt";
            this.rdbInt.Size = new System.Drawing.Size(143, 17);
            this.rdbInt.TabIndex = 3;
            this.rdbInt.Text = "*frmVDF_Vorgabe_rdbInt";
            this.rdbInt.UseVisualStyleBackColor = true;
            // 
            // rdbByte
            // 
            this.rdbByte.AutoSize = true;
            this.rdbByte.Location = new System.Drawing.Point(12, 42);
            this.rdbByte.Name = "rdbByte";
            this.rdbByte.Size = new System.Drawing.Size(152, 17);
            this.rdbByte.TabIndex = 2;
            this.rdbByte.Text = "*frmVDF_Vorgabe_rdbByte";
            this.rdbByte.UseVisualStyleBackColor = true;
            // 
            // rdbBool
            // 
            this.rdbBool.AutoSize = true;
            this.rdbBool.Location = new System.Drawing.Point(12, 19);
            this.rdbBool.Name = "rdbBool";
            this.rdbBool.Size = new System.Drawing.Size(152, 17);
            this.rdbBool.TabIndex = 1;
            this.rdbBool.Text = "*frmVDF_Vorgabe_rdbBool";
            this.rdbBool.UseVisualStyleBackColor = true;
            // 
            // btnOK
            // 
            this.btnOK.Image = global::ValvoTra.My.Resources.Resources.btnOK_24;
            this.btnOK.Location = new System.Drawing.Point(9, 254);
            this.btnOK.MinimumSize = new System.Drawing.Size(108, 29);
            this.btnOK.Name = "btnOK";
            this.btnOK.Size = new System.Drawing.Size(108, 29);
            this.btnOK.TabIndex = 5;
            this.btnOK.Text = "*btnOK";
            this.btnOK.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
            this.btnOK.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText;
            this.btnOK.UseVisualStyleBackColor = true;
            // 
            // btnCancel
            // 
            this.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.btnCancel.Image = global::ValvoTra.My.Resources.Resources.btnCancel_24;
            this.btnCancel.Location = new System.Drawing.Point(120, 254);
            this.btnCancel.Name = "btnCancel";
            this.btnCancel.Size = new System.Drawing.Size(108, 29);
            this.btnCancel.TabIndex = 6;
            this.btnCancel.Text = "*btnCancel";
            this.btnCancel.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
            this.btnCancel.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText;
            this.btnCancel.UseVisualStyleBackColor = true;
            // 
            // GroupBox1
            // 
            this.GroupBox1.Controls.Add(this.txtVorgabe);
            this.GroupBox1.Location = new System.Drawing.Point(9, 201);
            this.GroupBox1.Name = "GroupBox1";
            this.GroupBox1.Size = new System.Drawing.Size(219, 47);
            this.GroupBox1.TabIndex = 7;
            this.GroupBox1.TabStop = false;
            this.GroupBox1.Text = "*frmVDF_Vorgabe_lblVorgabe";
            // 
            // txtVorgabe
            // 
            this.txtVorgabe.Location = new System.Drawing.Point(4, 19);
            this.txtVorgabe.Name = "txtVorgabe";
            this.txtVorgabe.Size = new System.Drawing.Size(206, 20);
            this.txtVorgabe.TabIndex = 1;
            this.txtVorgabe.TextAlign = System.Windows.Forms.HorizontalAlignment.Right;
            // 
            // lblCharCount
            // 
            this.lblCharCount.Location = new System.Drawing.Point(141, 193);
            this.lblCharCount.Name = "lblCharCount";
            this.lblCharCount.Size = new System.Drawing.Size(84, 12);
            this.lblCharCount.TabIndex = 8;
            this.lblCharCount.Text = "Label1";
            this.lblCharCount.TextAlign = System.Drawing.ContentAlignment.TopRight;
            // 
            // frmVDF_Vorgabe
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.BackColor = System.Drawing.Color.FromArgb(222, 222, 222);
            this.ClientSize = new System.Drawing.Size(233, 289);
            this.Controls.Add(this.lblCharCount);
            this.Controls.Add(this.GroupBox1);
            this.Controls.Add(this.btnCancel);
            this.Controls.Add(this.btnOK);
            this.Controls.Add(this.grpDataType);
            this.Controls.Add(this.grpByteOrder);
            this.Controls.Add(this.grpBase);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow;
            this.KeyPreview = true;
            this.Name = "frmVDF_Vorgabe";
            this.ShowInTaskbar = false;
            this.Text = "*frmVDF_Vorgabe";
            this.grpBase.ResumeLayout(false);
            this.grpBase.PerformLayout();
            this.grpByteOrder.ResumeLayout(false);
            this.grpByteOrder.PerformLayout();
            this.grpDataType.ResumeLayout(false);
            this.grpDataType.PerformLayout();
            this.GroupBox1.ResumeLayout(false);
            this.GroupBox1.PerformLayout();
            this.ResumeLayout(false);

        }
        internal virtual System.Windows.Forms.GroupBox grpBase
        {
            get
            {
                return _grpBase;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _grpBase = value;
            }
        }

        private System.Windows.Forms.GroupBox _grpBase;

        internal virtual System.Windows.Forms.RadioButton rdbBin
        {
            get
            {
                return _rdbBin;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _rdbBin = value;
            }
        }

        private System.Windows.Forms.RadioButton _rdbBin;

        internal virtual System.Windows.Forms.RadioButton rdbHex
        {
            get
            {
                return _rdbHex;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _rdbHex = value;
            }
        }

        private System.Windows.Forms.RadioButton _rdbHex;

        internal virtual System.Windows.Forms.RadioButton rdbDez
        {
            get
            {
                return _rdbDez;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _rdbDez = value;
            }
        }

        private System.Windows.Forms.RadioButton _rdbDez;

        internal virtual System.Windows.Forms.GroupBox grpByteOrder
        {
            get
            {
                return _grpByteOrder;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _grpByteOrder = value;
            }
        }

        private System.Windows.Forms.GroupBox _grpByteOrder;

        internal virtual System.Windows.Forms.RadioButton rdbHigh_Low
        {
            get
            {
                return _rdbHigh_Low;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _rdbHigh_Low = value;
            }
        }

        private System.Windows.Forms.RadioButton _rdbHigh_Low;

        internal virtual System.Windows.Forms.RadioButton rdbLow_High
        {
            get
            {
                return _rdbLow_High;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _rdbLow_High = value;
            }
        }

        private System.Windows.Forms.RadioButton _rdbLow_High;

        internal virtual System.Windows.Forms.GroupBox grpDataType
        {
            get
            {
                return _grpDataType;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _grpDataType = value;
            }
        }

        private System.Windows.Forms.GroupBox _grpDataType;

        internal virtual System.Windows.Forms.RadioButton rdbWord
        {
            get
            {
                return _rdbWord;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler eventHandler = rdbWord_CheckedChanged;
                if (_rdbWord != null)
                {
                    _rdbWord.CheckedChanged -= eventHandler;
                }

                _rdbWord = value;
                if (_rdbWord != null)
                {
                    _rdbWord.CheckedChanged += eventHandler;
                }
            }
        }

        private System.Windows.Forms.RadioButton _rdbWord;

        internal virtual System.Windows.Forms.RadioButton rdbString
        {
            get
            {
                return _rdbString;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler eventHandler = rdbString_CheckedChanged;
                if (_rdbString != null)
                {
                    _rdbString.CheckedChanged -= eventHandler;
                }

                _rdbString = value;
                if (_rdbString != null)
                {
                    _rdbString.CheckedChanged += eventHandler;
                }
            }
        }

        private System.Windows.Forms.RadioButton _rdbString;

        internal virtual System.Windows.Forms.RadioButton rdbReal
        {
            get
            {
                return _rdbReal;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler eventHandler = rdbReal_CheckedChanged;
                if (_rdbReal != null)
                {
                    _rdbReal.CheckedChanged -= eventHandler;
                }

                _rdbReal = value;
                if (_rdbReal != null)
                {
                    _rdbReal.CheckedChanged += eventHandler;
                }
            }
        }

        private System.Windows.Forms.RadioButton _rdbReal;

        internal virtual System.Windows.Forms.RadioButton rdbDInt
        {
            get
            {
                return _rdbDInt;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler eventHandler = rdbDInt_CheckedChanged;
                if (_rdbDInt != null)
                {
                    _rdbDInt.CheckedChanged -= eventHandler;
                }

                _rdbDInt = value;
                if (_rdbDInt != null)
                {
                    _rdbDInt.CheckedChanged += eventHandler;
                }
            }
        }

        private System.Windows.Forms.RadioButton _rdbDInt;

        internal virtual System.Windows.Forms.RadioButton rdbInt
        {
            get
            {
                return _rdbInt;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler eventHandler = rdbInt_CheckedChanged;
                if (_rdbInt != null)
                {
                    _rdbInt.CheckedChanged -= eventHandler;
                }

                _rdbInt = value;
                if (_rdbInt != null)
                {
                    _rdbInt.CheckedChanged += eventHandler;
                }
            }
        }

        private System.Windows.Forms.RadioButton _rdbInt;

        internal virtual System.Windows.Forms.RadioButton rdbByte
        {
            get
            {
                return _rdbByte;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler eventHandler = rdbByte_CheckedChanged;
                if (_rdbByte != null)
                {
                    _rdbByte.CheckedChanged -= eventHandler;
                }

                _rdbByte = value;
                if (_rdbByte != null)
                {
                    _rdbByte.CheckedChanged += eventHandler;
                }
            }
        }

        private System.Windows.Forms.RadioButton _rdbByte;

        internal virtual System.Windows.Forms.RadioButton rdbBool
        {
            get
            {
                return _rdbBool;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler eventHandler = rdbBool_CheckedChanged;
                if (_rdbBool != null)
                {
                    _rdbBool.CheckedChanged -= eventHandler;
                }

                _rdbBool = value;
                if (_rdbBool != null)
                {
                    _rdbBool.CheckedChanged += eventHandler;
                }
            }
        }

        private System.Windows.Forms.RadioButton _rdbBool;

        internal virtual System.Windows.Forms.Button btnOK
        {
            get
            {
                return _btnOK;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler eventHandler = btnOK_Click;
                if (_btnOK != null)
                {
                    _btnOK.Click -= eventHandler;
                }

                _btnOK = value;
                if (_btnOK != null)
                {
                    _btnOK.Click += eventHandler;
                }
            }
        }

        private System.Windows.Forms.Button _btnOK;

        internal virtual System.Windows.Forms.Button btnCancel
        {
            get
            {
                return _btnCancel;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _btnCancel = value;
            }
        }

        private System.Windows.Forms.Button _btnCancel;

        internal virtual System.Windows.Forms.GroupBox GroupBox1
        {
            get
            {
                return _GroupBox1;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _GroupBox1 = value;
            }
        }

        private System.Windows.Forms.GroupBox _GroupBox1;

        internal virtual System.Windows.Forms.TextBox txtVorgabe
        {
            get
            {
                return _txtVorgabe;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler eventHandler = txtVorgabe_TextChanged_1;
                KeyPressEventHandler keyPressEventHandler = txtVorgabe_KeyPress;
                if (_txtVorgabe != null)
                {
                    _txtVorgabe.TextChanged -= eventHandler;
                    _txtVorgabe.KeyPress -= keyPressEventHandler;
                }

                _txtVorgabe = value;
                if (_txtVorgabe != null)
                {
                    _txtVorgabe.TextChanged += eventHandler;
                    _txtVorgabe.KeyPress += keyPressEventHandler;
                }
            }
        }

        private System.Windows.Forms.TextBox _txtVorgabe;

        internal virtual System.Windows.Forms.Label lblCharCount
        {
            get
            {
                return _lblCharCount;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _lblCharCount = value;
            }
        }

        private System.Windows.Forms.Label _lblCharCount;
    }
}
