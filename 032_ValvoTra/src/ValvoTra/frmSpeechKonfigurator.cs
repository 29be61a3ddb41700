/*
 * Builds a dialog with a read-only grid on the left, plus text fields for name, description, OID,
 * PV and type, buttons to add, copy and delete entries, and a MIB generator button.
 * InitializeComponent creates and places all controls. The constructor hooks the Load handler,
 * which calls GlobalFile.SetLanguageInForm, builds the dtVariables table keyed on ID, then calls
 * GlobalFile.LoadFormState. OK and Cancel close the dialog through their DialogResult values.
 * Every control is reached through a synchronized property over a private field, and none of these
 * properties attaches an event handler.
 */
using System;
using System.ComponentModel;
using System.Data;
using System.Drawing;
using System.Runtime.CompilerServices;
using System.Windows.Forms;
using Microsoft.VisualBasic.CompilerServices;
using ValvoTra.My;
using ValvoTra.My.Resources;

namespace ValvoTra
{
    [DesignerGenerated()]
    public partial class frmSpeechKonfigurator : Form
    {
        /// <summary>
        /// Container for non-control components; InitializeComponent in this form never assigns it,
        /// so Dispose finds it null and skips that branch.
        /// </summary>
        private IContainer components;
        /// <summary>
        /// AccessedThroughProperty ties this field to the txtVarType property, and the designer
        /// code assigns through that property; the same pattern repeats for every control below.
        /// </summary>
        [AccessedThroughProperty("txtVarType")]
        private TextBox _txtVarType;

        /// <summary>
        /// InitializeComponent disables this box, so it can display a type value but the user
        /// cannot edit it.
        /// </summary>
        internal virtual TextBox txtVarType
        {
            // Synchronized makes each accessor lock on the form instance, so gets and sets of any
            // of these control properties never run at the same time on two threads.
            [MethodImpl(MethodImplOptions.Synchronized)]
            get
            {
                return _txtVarType;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _txtVarType = value;
            }
        }

        [AccessedThroughProperty("btnMIBGenerator")]
        private Button _btnMIBGenerator;

        /// <summary>
        /// Anchored to the bottom and right edges, so it keeps its distance to that corner when the
        /// form is resized.
        /// </summary>
        internal virtual Button btnMIBGenerator
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            get
            {
                return _btnMIBGenerator;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _btnMIBGenerator = value;
            }
        }

        [AccessedThroughProperty("chkVarWriteable")]
        private CheckBox _chkVarWriteable;

        internal virtual CheckBox chkVarWriteable
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            get
            {
                return _chkVarWriteable;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _chkVarWriteable = value;
            }
        }

        [AccessedThroughProperty("dgvVariablen")]
        private DataGridView _dgvVariablen;

        /// <summary>
        /// The grid is read-only and anchored on all four sides, so it grows with the form; users
        /// cannot add rows, delete rows or resize columns in it.
        /// </summary>
        internal virtual DataGridView dgvVariablen
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            get
            {
                return _dgvVariablen;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _dgvVariablen = value;
            }
        }

        [AccessedThroughProperty("lblVarDescription")]
        private Label _lblVarDescription;

        internal virtual Label lblVarDescription
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            get
            {
                return _lblVarDescription;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _lblVarDescription = value;
            }
        }

        [AccessedThroughProperty("lblVarPV")]
        private Label _lblVarPV;

        internal virtual Label lblVarPV
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            get
            {
                return _lblVarPV;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _lblVarPV = value;
            }
        }

        [AccessedThroughProperty("txtVarDescription")]
        private TextBox _txtVarDescription;

        internal virtual TextBox txtVarDescription
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            get
            {
                return _txtVarDescription;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _txtVarDescription = value;
            }
        }

        [AccessedThroughProperty("btnOK")]
        private Button _btnOK;

        /// <summary>
        /// Its DialogResult is OK, so when the form runs through ShowDialog a click closes it and
        /// returns OK without any Click handler.
        /// </summary>
        internal virtual Button btnOK
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            get
            {
                return _btnOK;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _btnOK = value;
            }
        }

        [AccessedThroughProperty("txtVarLevel")]
        private MaskedTextBox _txtVarLevel;

        /// <summary>
        /// Mask 999999990 makes only the last of nine digit positions required, so any input of one
        /// to nine digits is complete; this box and its label start hidden.
        /// </summary>
        internal virtual MaskedTextBox txtVarLevel
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            get
            {
                return _txtVarLevel;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _txtVarLevel = value;
            }
        }

        [AccessedThroughProperty("lblVarLevel")]
        private Label _lblVarLevel;

        internal virtual Label lblVarLevel
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            get
            {
                return _lblVarLevel;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _lblVarLevel = value;
            }
        }

        [AccessedThroughProperty("txtVarPV")]
        private TextBox _txtVarPV;

        internal virtual TextBox txtVarPV
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            get
            {
                return _txtVarPV;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _txtVarPV = value;
            }
        }

        [AccessedThroughProperty("txtVarOid")]
        private TextBox _txtVarOid;

        internal virtual TextBox txtVarOid
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            get
            {
                return _txtVarOid;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _txtVarOid = value;
            }
        }

        [AccessedThroughProperty("lblVarOid")]
        private Label _lblVarOid;

        internal virtual Label lblVarOid
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            get
            {
                return _lblVarOid;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _lblVarOid = value;
            }
        }

        [AccessedThroughProperty("txtVarName")]
        private TextBox _txtVarName;

        internal virtual TextBox txtVarName
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            get
            {
                return _txtVarName;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _txtVarName = value;
            }
        }

        [AccessedThroughProperty("lblVarName")]
        private Label _lblVarName;

        internal virtual Label lblVarName
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            get
            {
                return _lblVarName;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _lblVarName = value;
            }
        }

        [AccessedThroughProperty("btnSnmpConfNewVariable")]
        private Button _btnSnmpConfNewVariable;

        /// <summary>
        /// The new, copy and delete buttons anchor bottom, left and right, so they widen with the
        /// form and stay below the grid.
        /// </summary>
        internal virtual Button btnSnmpConfNewVariable
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            get
            {
                return _btnSnmpConfNewVariable;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _btnSnmpConfNewVariable = value;
            }
        }

        [AccessedThroughProperty("btnSnmpConfCopyVariable")]
        private Button _btnSnmpConfCopyVariable;

        internal virtual Button btnSnmpConfCopyVariable
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            get
            {
                return _btnSnmpConfCopyVariable;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _btnSnmpConfCopyVariable = value;
            }
        }

        [AccessedThroughProperty("btnSnmpConfDeleteVariable")]
        private Button _btnSnmpConfDeleteVariable;

        internal virtual Button btnSnmpConfDeleteVariable
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            get
            {
                return _btnSnmpConfDeleteVariable;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _btnSnmpConfDeleteVariable = value;
            }
        }

        [AccessedThroughProperty("btnClose")]
        private Button _btnClose;

        /// <summary>
        /// Holds rows with ID, Name, OID and sPV columns; it is only built in the Load handler, so
        /// it is null until the form first loads.
        /// </summary>
        private DataTable dtVariables;

        public frmSpeechKonfigurator()
        {
            // The handler runs when the form is first shown, after InitializeComponent below has
            // already created the controls it works on.
            this.Load += this.frmSpeechKonfigurator_Load;
            this.InitializeComponent();
        }

        // Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
        [System.Diagnostics.DebuggerNonUserCode()]
        protected override void Dispose(bool disposing)
        {
            try
            {
                // Only a managed dispose releases the component container; base.Dispose in finally
                // runs even if that throws, and it also disposes the child controls in Controls.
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

        // Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
        // Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
        // Das Bearbeiten mit dem Code-Editor ist nicht möglich.
        [System.Diagnostics.DebuggerStepThrough()]
        private void InitializeComponent()
        {
            this.txtVarType = new TextBox();
            this.btnMIBGenerator = new Button();
            this.chkVarWriteable = new CheckBox();
            this.dgvVariablen = new DataGridView();
            this.lblVarDescription = new Label();
            this.lblVarPV = new Label();
            this.txtVarDescription = new TextBox();
            this.btnOK = new Button();
            this.txtVarLevel = new MaskedTextBox();
            this.lblVarLevel = new Label();
            this.txtVarPV = new TextBox();
            this.txtVarOid = new TextBox();
            this.lblVarOid = new Label();
            this.txtVarName = new TextBox();
            this.lblVarName = new Label();
            this.btnSnmpConfNewVariable = new Button();
            this.btnSnmpConfCopyVariable = new Button();
            this.btnSnmpConfDeleteVariable = new Button();
            this.btnClose = new Button();
            ((System.ComponentModel.ISupportInitialize)this.dgvVariablen).BeginInit();
            this.SuspendLayout();
            // 
            // txtVarType
            // 
            this.txtVarType.Enabled = false;
            this.txtVarType.Location = new Point(612, 113);
            this.txtVarType.Name = "txtVarType";
            this.txtVarType.Size = new Size(113, 20);
            this.txtVarType.TabIndex = 631;
            // 
            // btnMIBGenerator
            // 
            this.btnMIBGenerator.Anchor = ((AnchorStyles)(AnchorStyles.Bottom | AnchorStyles.Right));
            this.btnMIBGenerator.Location = new Point(799, 237);
            this.btnMIBGenerator.Name = "btnMIBGenerator";
            this.btnMIBGenerator.Size = new Size(190, 42);
            this.btnMIBGenerator.TabIndex = 630;
            this.btnMIBGenerator.Text = "*MiB_Generate";
            this.btnMIBGenerator.UseVisualStyleBackColor = true;
            // 
            // chkVarWriteable
            // 
            this.chkVarWriteable.AutoSize = true;
            this.chkVarWriteable.Location = new Point(476, 152);
            this.chkVarWriteable.Name = "chkVarWriteable";
            this.chkVarWriteable.Size = new Size(129, 17);
            this.chkVarWriteable.TabIndex = 622;
            this.chkVarWriteable.Text = "*txtSnmpVarWriteable";
            this.chkVarWriteable.UseVisualStyleBackColor = true;
            // 
            // dgvVariablen
            // 
            this.dgvVariablen.AllowUserToAddRows = false;
            this.dgvVariablen.AllowUserToDeleteRows = false;
            this.dgvVariablen.AllowUserToResizeColumns = false;
            this.dgvVariablen.Anchor = ((AnchorStyles)((AnchorStyles.Top | AnchorStyles.Bottom) | AnchorStyles.Left | (AnchorStyles.Right)));
            this.dgvVariablen.BackgroundColor = Color.White;
            this.dgvVariablen.ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.AutoSize;
            this.dgvVariablen.Location = new Point(12, 12);
            this.dgvVariablen.Name = "dgvVariablen";
            this.dgvVariablen.ReadOnly = true;
            this.dgvVariablen.RowHeadersWidth = 25;
            this.dgvVariablen.Size = new Size(225, 365);
            this.dgvVariablen.TabIndex = 613;
            // 
            // lblVarDescription
            // 
            this.lblVarDescription.Location = new Point(270, 59);
            this.lblVarDescription.Name = "lblVarDescription";
            this.lblVarDescription.Size = new Size(200, 20);
            this.lblVarDescription.TabIndex = 629;
            this.lblVarDescription.Text = "*txtSnmpVarDescription";
            this.lblVarDescription.TextAlign = ContentAlignment.MiddleRight;
            // 
            // lblVarPV
            // 
            this.lblVarPV.Location = new Point(270, 112);
            this.lblVarPV.Name = "lblVarPV";
            this.lblVarPV.Size = new Size(200, 20);
            this.lblVarPV.TabIndex = 627;
            this.lblVarPV.Text = "*txtSnmpVarPV";
            this.lblVarPV.TextAlign = ContentAlignment.MiddleRight;
            // 
            // txtVarDescription
            // 
            this.txtVarDescription.Location = new Point(476, 60);
            this.txtVarDescription.Name = "txtVarDescription";
            this.txtVarDescription.Size = new Size(249, 20);
            this.txtVarDescription.TabIndex = 624;
            // 
            // btnOK
            // 
            this.btnOK.Anchor = ((AnchorStyles)(AnchorStyles.Bottom | AnchorStyles.Right));
            this.btnOK.DialogResult = System.Windows.Forms.DialogResult.OK;
            this.btnOK.Image = (Image)Resources.btnOK_24;
            this.btnOK.Location = new Point(678, 532);
            this.btnOK.Name = "btnOK";
            this.btnOK.Size = new Size(125, 30);
            this.btnOK.TabIndex = 616;
            this.btnOK.Text = "*btnOK";
            this.btnOK.TextAlign = ContentAlignment.MiddleRight;
            this.btnOK.TextImageRelation = TextImageRelation.ImageBeforeText;
            this.btnOK.UseVisualStyleBackColor = true;
            // 
            // txtVarLevel
            // 
            this.txtVarLevel.Location = new Point(891, 387);
            this.txtVarLevel.Mask = "999999990";
            this.txtVarLevel.Name = "txtVarLevel";
            this.txtVarLevel.Size = new Size(62, 20);
            this.txtVarLevel.TabIndex = 623;
            this.txtVarLevel.Visible = false;
            // 
            // lblVarLevel
            // 
            this.lblVarLevel.Location = new Point(681, 387);
            this.lblVarLevel.Name = "lblVarLevel";
            this.lblVarLevel.Size = new Size(200, 20);
            this.lblVarLevel.TabIndex = 628;
            this.lblVarLevel.Text = "*txtSnmpVarLevel";
            this.lblVarLevel.TextAlign = ContentAlignment.MiddleRight;
            this.lblVarLevel.Visible = false;
            // 
            // txtVarPV
            // 
            this.txtVarPV.Location = new Point(476, 112);
            this.txtVarPV.Name = "txtVarPV";
            this.txtVarPV.Size = new Size(129, 20);
            this.txtVarPV.TabIndex = 621;
            // 
            // txtVarOid
            // 
            this.txtVarOid.Location = new Point(476, 86);
            this.txtVarOid.Name = "txtVarOid";
            this.txtVarOid.Size = new Size(249, 20);
            this.txtVarOid.TabIndex = 620;
            // 
            // lblVarOid
            // 
            this.lblVarOid.Location = new Point(270, 85);
            this.lblVarOid.Name = "lblVarOid";
            this.lblVarOid.Size = new Size(200, 20);
            this.lblVarOid.TabIndex = 626;
            this.lblVarOid.Text = "*txtSnmpVarOid";
            this.lblVarOid.TextAlign = ContentAlignment.MiddleRight;
            // 
            // txtVarName
            // 
            this.txtVarName.Location = new Point(476, 34);
            this.txtVarName.Name = "txtVarName";
            this.txtVarName.Size = new Size(249, 20);
            this.txtVarName.TabIndex = 619;
            // 
            // lblVarName
            // 
            this.lblVarName.Location = new Point(270, 33);
            this.lblVarName.Name = "lblVarName";
            this.lblVarName.Size = new Size(200, 20);
            this.lblVarName.TabIndex = 625;
            this.lblVarName.Text = "*txtSnmpVarName";
            this.lblVarName.TextAlign = ContentAlignment.MiddleRight;
            // 
            // btnSnmpConfNewVariable
            // 
            this.btnSnmpConfNewVariable.Anchor = ((AnchorStyles)((AnchorStyles.Bottom | AnchorStyles.Left) | (AnchorStyles.Right)));
            this.btnSnmpConfNewVariable.Location = new Point(15, 383);
            this.btnSnmpConfNewVariable.Name = "btnSnmpConfNewVariable";
            this.btnSnmpConfNewVariable.Size = new Size(222, 30);
            this.btnSnmpConfNewVariable.TabIndex = 615;
            this.btnSnmpConfNewVariable.Text = "*btnSnmpConfNewVariable";
            this.btnSnmpConfNewVariable.UseVisualStyleBackColor = true;
            // 
            // btnSnmpConfCopyVariable
            // 
            this.btnSnmpConfCopyVariable.Anchor = ((AnchorStyles)((AnchorStyles.Bottom | AnchorStyles.Left) | (AnchorStyles.Right)));
            this.btnSnmpConfCopyVariable.Location = new Point(15, 455);
            this.btnSnmpConfCopyVariable.Name = "btnSnmpConfCopyVariable";
            this.btnSnmpConfCopyVariable.Size = new Size(222, 30);
            this.btnSnmpConfCopyVariable.TabIndex = 618;
            this.btnSnmpConfCopyVariable.Text = "*btnSnmpConfCopyVariable";
            this.btnSnmpConfCopyVariable.UseVisualStyleBackColor = true;
            // 
            // btnSnmpConfDeleteVariable
            // 
            this.btnSnmpConfDeleteVariable.Anchor = ((AnchorStyles)((AnchorStyles.Bottom | AnchorStyles.Left) | (AnchorStyles.Right)));
            this.btnSnmpConfDeleteVariable.Location = new Point(15, 419);
            this.btnSnmpConfDeleteVariable.Name = "btnSnmpConfDeleteVariable";
            this.btnSnmpConfDeleteVariable.Size = new Size(222, 30);
            this.btnSnmpConfDeleteVariable.TabIndex = 617;
            this.btnSnmpConfDeleteVariable.Text = "*btnSnmpConfDeleteVariable";
            this.btnSnmpConfDeleteVariable.UseVisualStyleBackColor = true;
            // 
            // btnClose
            // 
            this.btnClose.Anchor = ((AnchorStyles)(AnchorStyles.Bottom | AnchorStyles.Right));
            this.btnClose.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.btnClose.Image = (Image)Resources.btnCancel_24;
            this.btnClose.Location = new Point(809, 532);
            this.btnClose.Name = "btnClose";
            this.btnClose.Size = new Size(125, 30);
            this.btnClose.TabIndex = 614;
            this.btnClose.Text = "*btnCancel";
            this.btnClose.TextAlign = ContentAlignment.MiddleRight;
            this.btnClose.TextImageRelation = TextImageRelation.ImageBeforeText;
            this.btnClose.UseVisualStyleBackColor = true;
            // 
            // frmSpeechKonfigurator
            // 
            this.AutoScaleDimensions = new SizeF(6f, 13f);
            this.AutoScaleMode = AutoScaleMode.Font;
            this.ClientSize = new Size(1035, 588);
            this.Controls.Add(this.txtVarType);
            this.Controls.Add(this.btnMIBGenerator);
            this.Controls.Add(this.chkVarWriteable);
            this.Controls.Add(this.dgvVariablen);
            this.Controls.Add(this.lblVarDescription);
            this.Controls.Add(this.lblVarPV);
            this.Controls.Add(this.txtVarDescription);
            this.Controls.Add(this.btnOK);
            this.Controls.Add(this.txtVarLevel);
            this.Controls.Add(this.lblVarLevel);
            this.Controls.Add(this.txtVarPV);
            this.Controls.Add(this.txtVarOid);
            this.Controls.Add(this.lblVarOid);
            this.Controls.Add(this.txtVarName);
            this.Controls.Add(this.lblVarName);
            this.Controls.Add(this.btnSnmpConfNewVariable);
            this.Controls.Add(this.btnSnmpConfCopyVariable);
            this.Controls.Add(this.btnSnmpConfDeleteVariable);
            this.Controls.Add(this.btnClose);
            this.Name = "frmSpeechKonfigurator";
            this.Text = "frmSpeechKonfigurator";
            ((System.ComponentModel.ISupportInitialize)this.dgvVariablen).EndInit();
            this.ResumeLayout(false);
            this.PerformLayout();
        }

        /// <summary>
        /// DialogResult Cancel lets a click close a modal run of this form and return Cancel
        /// without a Click handler.
        /// </summary>
        internal virtual Button btnClose
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            get
            {
                return _btnClose;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _btnClose = value;
            }
        }

        private void frmSpeechKonfigurator_Load(object sender, EventArgs e)
        {
            // Runs first, before the table is built and before LoadFormState, on controls
            // InitializeComponent has already created.
            GlobalFile.SetLanguageInForm(this);
            // A fresh table replaces any earlier one each time Load fires.
            dtVariables = new DataTable();
            // 'Create the Columns for the DataTable
            dtVariables.Columns.Add(new DataColumn("ID", typeof(int)));
            dtVariables.Columns.Add(new DataColumn("Name", typeof(string)));
            dtVariables.Columns.Add(new DataColumn("OID", typeof(string)));
            // ID becomes the primary key next, so the table rejects a null ID and adding a second
            // row with an existing ID throws a ConstraintException.
            dtVariables.Columns.Add(new DataColumn("sPV", typeof(string)));
            // 'Set the PrimaryKey
            dtVariables.PrimaryKey = new DataColumn[] { dtVariables.Columns["ID"] };
            // Called last, after the language pass and table setup, with an empty string as its
            // second argument.
            GlobalFile.LoadFormState(this, "");
        }
    }
}
