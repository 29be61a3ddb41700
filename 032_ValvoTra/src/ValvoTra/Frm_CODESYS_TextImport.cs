/*
 * Lets the user pick an .EXP text export, lists every CODESYS-style variable declared with an AT
 * address in a grid, and lets selected rows be dragged out as semicolon-separated insert lines.
 * Aktualisieren reads the whole file and makes two passes over its lines. The first pass collects
 * TYPE ... END_TYPE definitions by name. The second tracks PROGRAM, VAR, VAR_GLOBAL, STRUCT and
 * TYPE blocks and parses each declaration's name, address, type and (* *) comment. Arrays are
 * expanded per index, and known structure types are expanded per member through CreateWerteArray,
 * which shares the word and bit offsets by reference. All entries go into Symbolliste under a
 * numeric key, which drops duplicates and sets the grid order.
 */
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using System;
using System.Collections;
using System.ComponentModel;
using System.Diagnostics;
using System.Drawing;
using System.IO;
using System.Runtime.CompilerServices;
using System.Text;
using System.Windows.Forms;

namespace ValvoTra
{
    /// <summary>
    /// Designer-built dialog. Each control is exposed through a property whose setter moves the
    /// control's event handlers from the old instance to the new one, so code that replaces a
    /// control keeps its handlers.
    /// </summary>
    [DesignerGenerated()]
    public class Frm_CodeSys_TextImport : System.Windows.Forms.Form
    {

        //Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
        [DebuggerNonUserCode()]
        protected override void Dispose(bool disposing)
        {
            // Only a disposing call with a non-null container releases the components; the base
            // call runs in every case.
            if (disposing && components != null)
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        //Wird vom Windows Form-Designer benötigt.
        private IContainer components;

        //Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
        //Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
        //Das Bearbeiten mit dem Code-Editor ist nicht möglich.
        [DebuggerStepThrough()]
        private void InitializeComponent()
        {
            var resources = new System.ComponentModel.ComponentResourceManager(typeof(Frm_CodeSys_TextImport));
            Button1 = new Button();
            Button2 = new Button();
            TextBox1 = new TextBox();
            dgvResults = new DataGridView();
            DataGridViewTextBoxColumn1 = new DataGridViewTextBoxColumn();
            DataGridViewTextBoxColumn2 = new DataGridViewTextBoxColumn();
            DataGridViewTextBoxColumn3 = new DataGridViewTextBoxColumn();
            DataGridViewTextBoxColumn4 = new DataGridViewTextBoxColumn();
            btnCancel = new Button();
            chkUseAdress = new CheckBox();
            chkUseComments = new CheckBox();
            ITEMNAME = new DataGridViewTextBoxColumn();
            Adresse = new DataGridViewTextBoxColumn();
            VarType = new DataGridViewTextBoxColumn();
            Description = new DataGridViewTextBoxColumn();
            OpenFileDialog1 = new OpenFileDialog();
            Button3 = new Button();
            ((System.ComponentModel.ISupportInitialize)dgvResults).BeginInit();
            SuspendLayout();
            //
            //Button1
            //
            Button1.Anchor = (AnchorStyles)(AnchorStyles.Bottom | AnchorStyles.Right);
            Button1.Enabled = false;
            Button1.Image = My.Resources.Resources._16x16_Refresh;
            Button1.Location = new Point(578, 515);
            Button1.Name = "Button1";
            Button1.Size = new Size(100, 29);
            Button1.TabIndex = 29;
            Button1.Text = "*frmOption_HTML_btnUpdate";
            Button1.TextAlign = ContentAlignment.MiddleRight;
            Button1.TextImageRelation = TextImageRelation.ImageBeforeText;
            Button1.UseVisualStyleBackColor = true;
            //
            //Button2
            //
            Button2.Anchor = (AnchorStyles)(AnchorStyles.Bottom | AnchorStyles.Left);
            Button2.Location = new Point(542, 515);
            Button2.Name = "Button2";
            Button2.Size = new Size(31, 23);
            Button2.TabIndex = 30;
            Button2.Text = "...";
            Button2.UseVisualStyleBackColor = true;
            //
            //TextBox1
            //
            TextBox1.Anchor = (AnchorStyles)(AnchorStyles.Bottom | AnchorStyles.Left);
            TextBox1.Location = new Point(12, 515);
            TextBox1.Name = "TextBox1";
            TextBox1.Size = new Size(515, 20);
            TextBox1.TabIndex = 31;
            //
            //dgvResults
            //
            dgvResults.AllowUserToAddRows = false;
            dgvResults.AllowUserToDeleteRows = false;
            dgvResults.AllowUserToResizeRows = false;
            dgvResults.Anchor = (AnchorStyles)(AnchorStyles.Top | AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right);
            dgvResults.ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.AutoSize;
            dgvResults.Columns.AddRange(new DataGridViewColumn[] { ITEMNAME, Adresse, VarType, Description });
            dgvResults.Location = new Point(12, 12);
            dgvResults.Name = "dgvResults";
            dgvResults.ReadOnly = true;
            dgvResults.RowHeadersVisible = false;
            dgvResults.SelectionMode = DataGridViewSelectionMode.FullRowSelect;
            dgvResults.Size = new Size(768, 480);
            dgvResults.TabIndex = 32;
            dgvResults.Visible = false;
            //
            //DataGridViewTextBoxColumn1
            //
            DataGridViewTextBoxColumn1.HeaderText = "*ITEMNAME";
            DataGridViewTextBoxColumn1.Name = "DataGridViewTextBoxColumn1";
            DataGridViewTextBoxColumn1.ReadOnly = true;
            DataGridViewTextBoxColumn1.Width = 300;
            //
            //DataGridViewTextBoxColumn2
            //
            DataGridViewTextBoxColumn2.AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill;
            DataGridViewTextBoxColumn2.HeaderText = "*Adresse";
            DataGridViewTextBoxColumn2.Name = "DataGridViewTextBoxColumn2";
            DataGridViewTextBoxColumn2.ReadOnly = true;
            //
            //DataGridViewTextBoxColumn3
            //
            DataGridViewTextBoxColumn3.HeaderText = "*VarType";
            DataGridViewTextBoxColumn3.Name = "DataGridViewTextBoxColumn3";
            DataGridViewTextBoxColumn3.ReadOnly = true;
            DataGridViewTextBoxColumn3.Width = 80;
            //
            //DataGridViewTextBoxColumn4
            //
            DataGridViewTextBoxColumn4.HeaderText = "*ItemDescription";
            DataGridViewTextBoxColumn4.Name = "DataGridViewTextBoxColumn4";
            DataGridViewTextBoxColumn4.ReadOnly = true;
            DataGridViewTextBoxColumn4.Width = 300;
            //
            //btnCancel
            //
            btnCancel.Anchor = (AnchorStyles)(AnchorStyles.Bottom | AnchorStyles.Right);
            btnCancel.DialogResult = DialogResult.Cancel;
            btnCancel.Image = My.Resources.Resources.btnCancel_24;
            btnCancel.Location = new Point(684, 515);
            btnCancel.Name = "btnCancel";
            btnCancel.Size = new Size(96, 29);
            btnCancel.TabIndex = 33;
            btnCancel.Text = "*btnCancel";
            btnCancel.TextAlign = ContentAlignment.MiddleRight;
            btnCancel.TextImageRelation = TextImageRelation.ImageBeforeText;
            btnCancel.UseVisualStyleBackColor = true;
            //
            //chkUseAdress
            //
            chkUseAdress.Anchor = (AnchorStyles)(AnchorStyles.Bottom | AnchorStyles.Left);
            chkUseAdress.AutoSize = true;
            chkUseAdress.Location = new Point(12, 541);
            chkUseAdress.Name = "chkUseAdress";
            chkUseAdress.Size = new Size(79, 17);
            chkUseAdress.TabIndex = 34;
            chkUseAdress.Text = "*useAdress";
            chkUseAdress.UseVisualStyleBackColor = true;
            //
            //chkUseComments
            //
            chkUseComments.Anchor = (AnchorStyles)(AnchorStyles.Bottom | AnchorStyles.Left);
            chkUseComments.AutoSize = true;
            chkUseComments.Location = new Point(231, 541);
            chkUseComments.Name = "chkUseComments";
            chkUseComments.Size = new Size(91, 17);
            chkUseComments.TabIndex = 35;
            chkUseComments.Text = "*useComment";
            chkUseComments.UseVisualStyleBackColor = true;
            //
            //ITEMNAME
            //
            ITEMNAME.HeaderText = "*ITEMNAME";
            ITEMNAME.Name = "ITEMNAME";
            ITEMNAME.ReadOnly = true;
            ITEMNAME.Width = 200;
            //
            //Adresse
            //
            Adresse.AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill;
            Adresse.HeaderText = "*Adresse";
            Adresse.Name = "Adresse";
            Adresse.ReadOnly = true;
            //
            //VarType
            //
            VarType.HeaderText = "*VarType";
            VarType.Name = "VarType";
            VarType.ReadOnly = true;
            VarType.Width = 80;
            //
            //Description
            //
            Description.HeaderText = "*ItemDescription";
            Description.Name = "Description";
            Description.ReadOnly = true;
            Description.Width = 300;
            //
            //OpenFileDialog1
            //
            OpenFileDialog1.DefaultExt = "EXP";
            OpenFileDialog1.FileName = "OpenFileDialog1";
            //
            //Button3
            //
            Button3.Anchor = (AnchorStyles)(AnchorStyles.Bottom | AnchorStyles.Left);
            Button3.Image = My.Resources.Resources.BINOCULR;
            Button3.ImageAlign = ContentAlignment.MiddleLeft;
            Button3.Location = new Point(435, 541);
            Button3.Name = "Button3";
            Button3.Size = new Size(92, 22);
            Button3.TabIndex = 36;
            Button3.Text = "*Field_Search";
            Button3.TextAlign = ContentAlignment.MiddleRight;
            Button3.UseVisualStyleBackColor = true;
            //
            //Frm_CodeSys_TextImport
            //
            AutoScaleDimensions = new SizeF(6.0f, 13.0f);
            AutoScaleMode = AutoScaleMode.Font;
            ClientSize = new Size(792, 566);
            Controls.Add(Button3);
            Controls.Add(chkUseComments);
            Controls.Add(chkUseAdress);
            Controls.Add(btnCancel);
            Controls.Add(dgvResults);
            Controls.Add(TextBox1);
            Controls.Add(Button2);
            Controls.Add(Button1);
            Icon = (System.Drawing.Icon)resources.GetObject("$this.Icon");
            Name = "Frm_CodeSys_TextImport";
            Text = "*frmVDFGruppe_CodeSys";
            ((System.ComponentModel.ISupportInitialize)dgvResults).EndInit();
            ResumeLayout(false);
            PerformLayout();
        }

        public Frm_CodeSys_TextImport()
        {
            // The Load handler is attached before InitializeComponent but only runs when the form
            // is first shown, so every control already exists when it runs.
            Load += Frm_CODESYS_TextImport_Load;
            // Symbolliste has to exist before any parse because Aktualisieren clears it first. It
            // is a SortedList, so the grid later lists the entries ordered by their numeric key.
            Symbolliste = new SortedList();
            InitializeComponent();
        }

        internal virtual Button Button1
        {
            // Synchronized locks the form instance for each get and set of this property; the
            // other control properties use the same attribute.
            [MethodImpl(MethodImplOptions.Synchronized)]
            get
            {
                return _Button1;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                // Setter pattern shared by every event-bearing control property here: detach the
                // handler from the previous control, store the new one, then attach the handler to
                // it. Assigning the same control again leaves exactly one handler attached, not
                // two.
                EventHandler value1 = Button1_Click;
                if (_Button1 != null)
                {
                    _Button1.Click -= value1;
                }

                _Button1 = value;
                if (_Button1 != null)
                {
                    _Button1.Click += value1;
                }
            }
        }

        private Button _Button1;
        internal virtual Button Button2
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            get
            {
                return _Button2;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                // Same detach and attach pattern; the "..." button opens the file dialog through
                // OpenDialog.
                EventHandler value1 = Button2_Click;
                if (_Button2 != null)
                {
                    _Button2.Click -= value1;
                }

                _Button2 = value;
                if (_Button2 != null)
                {
                    _Button2.Click += value1;
                }
            }
        }

        private Button _Button2;
        internal virtual TextBox TextBox1
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            get
            {
                return _TextBox1;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                // Every change of the path text re-checks whether the refresh button may be
                // enabled.
                EventHandler value1 = TextBox1_TextChanged;
                if (_TextBox1 != null)
                {
                    _TextBox1.TextChanged -= value1;
                }

                _TextBox1 = value;
                if (_TextBox1 != null)
                {
                    _TextBox1.TextChanged += value1;
                }
            }
        }

        private TextBox _TextBox1;
        internal virtual DataGridView dgvResults
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            get
            {
                return _dgvResults;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                // Both grid handlers move together. Button3_Click relies on this when it writes
                // the grid back through this setter after handing it by reference to frmSearch.
                MouseEventHandler value1 = dgvResults_MouseDown;
                DataGridViewCellEventHandler value2 = dgvResults_CellContentClick;
                if (_dgvResults != null)
                {
                    _dgvResults.MouseDown -= value1;
                    _dgvResults.CellContentClick -= value2;
                }

                _dgvResults = value;
                if (_dgvResults != null)
                {
                    _dgvResults.MouseDown += value1;
                    _dgvResults.CellContentClick += value2;
                }
            }
        }

        private DataGridView _dgvResults;
        internal virtual DataGridViewTextBoxColumn DataGridViewTextBoxColumn1
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            get
            {
                return _DataGridViewTextBoxColumn1;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _DataGridViewTextBoxColumn1 = value;
            }
        }

        private DataGridViewTextBoxColumn _DataGridViewTextBoxColumn1;
        internal virtual DataGridViewTextBoxColumn DataGridViewTextBoxColumn2
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            get
            {
                return _DataGridViewTextBoxColumn2;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _DataGridViewTextBoxColumn2 = value;
            }
        }

        private DataGridViewTextBoxColumn _DataGridViewTextBoxColumn2;
        internal virtual DataGridViewTextBoxColumn DataGridViewTextBoxColumn3
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            get
            {
                return _DataGridViewTextBoxColumn3;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _DataGridViewTextBoxColumn3 = value;
            }
        }

        private DataGridViewTextBoxColumn _DataGridViewTextBoxColumn3;
        internal virtual DataGridViewTextBoxColumn DataGridViewTextBoxColumn4
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            get
            {
                return _DataGridViewTextBoxColumn4;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _DataGridViewTextBoxColumn4 = value;
            }
        }

        private DataGridViewTextBoxColumn _DataGridViewTextBoxColumn4;
        internal virtual Button btnCancel
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            get
            {
                return _btnCancel;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                // Same pattern for the cancel button, which closes the form.
                EventHandler value1 = btnCancel_Click;
                if (_btnCancel != null)
                {
                    _btnCancel.Click -= value1;
                }

                _btnCancel = value;
                if (_btnCancel != null)
                {
                    _btnCancel.Click += value1;
                }
            }
        }

        private Button _btnCancel;
        internal virtual CheckBox chkUseAdress
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            get
            {
                return _chkUseAdress;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _chkUseAdress = value;
            }
        }

        private CheckBox _chkUseAdress;
        internal virtual CheckBox chkUseComments
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            get
            {
                return _chkUseComments;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                // Same pattern for the comment checkbox; whether comments go into dragged lines is
                // read directly from Checked in dgvResults_MouseDown.
                EventHandler value1 = chkUseComments_CheckedChanged;
                if (_chkUseComments != null)
                {
                    _chkUseComments.CheckedChanged -= value1;
                }

                _chkUseComments = value;
                if (_chkUseComments != null)
                {
                    _chkUseComments.CheckedChanged += value1;
                }
            }
        }

        private CheckBox _chkUseComments;
        internal virtual DataGridViewTextBoxColumn ITEMNAME
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            get
            {
                return _ITEMNAME;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _ITEMNAME = value;
            }
        }

        private DataGridViewTextBoxColumn _ITEMNAME;
        internal virtual DataGridViewTextBoxColumn Adresse
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            get
            {
                return _Adresse;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _Adresse = value;
            }
        }

        private DataGridViewTextBoxColumn _Adresse;
        internal virtual DataGridViewTextBoxColumn VarType
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            get
            {
                return _VarType;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _VarType = value;
            }
        }

        private DataGridViewTextBoxColumn _VarType;
        internal virtual DataGridViewTextBoxColumn Description
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            get
            {
                return _Description;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _Description = value;
            }
        }

        private DataGridViewTextBoxColumn _Description;
        internal virtual OpenFileDialog OpenFileDialog1
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            get
            {
                return _OpenFileDialog1;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                // Same pattern for the dialog's FileOk event.
                CancelEventHandler value1 = OpenFileDialog1_FileOk;
                if (_OpenFileDialog1 != null)
                {
                    _OpenFileDialog1.FileOk -= value1;
                }

                _OpenFileDialog1 = value;
                if (_OpenFileDialog1 != null)
                {
                    _OpenFileDialog1.FileOk += value1;
                }
            }
        }

        private OpenFileDialog _OpenFileDialog1;
        internal virtual Button Button3
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            get
            {
                return _Button3;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                // Same pattern for the search button, which opens the search window on the grid.
                EventHandler value1 = Button3_Click;
                if (_Button3 != null)
                {
                    _Button3.Click -= value1;
                }

                _Button3 = value;
                if (_Button3 != null)
                {
                    _Button3.Click += value1;
                }
            }
        }

        private Button _Button3;
        /// <summary>
        /// Maps an integer key (word * 100 + bit, plus 100000 for %Q or 200000 for %I) to a Var.
        /// Aktualisieren fills and reads it, and CreateWerteArray adds structure members to it.
        /// </summary>
        private SortedList Symbolliste;
        /// <summary>
        /// Written as the fifth field of every line built for dragging. Nothing in this form
        /// assigns it, so its value comes from the code that opens the form.
        /// </summary>
        public int Kanalnr;

        /// <summary>
        /// Shows the file dialog, seeded with the current path. On OK it stores the chosen path and
        /// parses the file at once. An exception escaping this block clears the path box, which in
        /// turn disables Button1 through TextBox1_TextChanged.
        /// </summary>
        private void OpenDialog()
        {
            OpenFileDialog1.Filter = "Wago Projekt Export|*.EXP";
            OpenFileDialog1.FilterIndex = 0;
            // Only a non-empty path replaces the dialog's starting file name; otherwise the
            // designer-set name stays in the dialog.
            if (TextBox1.Text.Length > 0)
            {
                OpenFileDialog1.FileName = TextBox1.Text;
            }

            try
            {
                if (OpenFileDialog1.ShowDialog() == DialogResult.OK)
                {
                    // Setting the text fires TextBox1_TextChanged, which enables Button1 for an
                    // existing file before the parse starts.
                    TextBox1.Text = OpenFileDialog1.FileName;
                    Aktualisieren();
                }
            }
            catch (Exception)
            {
                TextBox1.Text = "";
            }
        }

        private void Button2_Click(object sender, EventArgs e)
        {
            OpenDialog();
        }

        /// <summary>
        /// Rebuilds Symbolliste and the grid from the file named in TextBox1. Any exception inside,
        /// such as a missing file or a duplicate TYPE name, is shown in a message box. The grid is
        /// then made visible with whatever rows it already held.
        /// </summary>
        public void Aktualisieren()
        {
            // The word and bit offsets are declared outside the line loop and the try, so they
            // carry over from one declaration to the next. Each address form below overwrites
            // them, and CreateWerteArray advances them by reference.
            int Wortoffset = 0;
            int BitOffset = 0;
            try
            {
                string Filename = TextBox1.Text;
                // Cleared first so that a reload does not mix keys from the previously loaded
                // file.
                Symbolliste.Clear();
                UseWaitCursor = true;
                // The whole file is read into one buffer sized to its length and decoded with
                // Encoding.Default before the text is split.
                var fs = new FileStream(Filename, FileMode.Open, FileAccess.Read);
                var data = new byte[(int)fs.Length - 1 + 1];
                fs.Read(data, 0, data.Length);
                fs.Close();
                string tmpstr = Encoding.Default.GetString(data);
                // Splitting on carriage returns alone leaves every piece after the first starting
                // with the line feed of a CRLF pair; the trimming below removes it.
                string[] alledateien = tmpstr.Split('\r');
                int IstProgram = 0;
                int IsProgram = 0;
                int VarIn = 0;
                int ZeigerIn = 0;
                int ZeigerOut = 0;
                int Istglobal = 0;
                int IsGlobal = 0;
                int Zeigerstruct = 0;
                int IstType = 0;
                int IsType = 0;
                string TypeStruct = "";
                bool Gültig = false;
                var TypesListe = new Hashtable();
                string Type_text = "";
                string Type_Text = "";
                bool Ismyvartype = false;
                // First pass: only TYPE ... END_TYPE blocks matter. Each block becomes an entry in
                // TypesListe that maps the upper-case type name to its concatenated member
                // declarations, which the second pass uses to expand variables of that type.
                foreach (string _a in alledateien)
                {
                    string a = _a;
                    // Pieces of one character or less are skipped, which also drops a piece that
                    // holds only the line feed of an empty line.
                    if (a.Length > 1)
                    {
                        // Exactly one character with a code below 33 (a space or a control
                        // character) is cut from each end. A second such character at the same end
                        // stays.
                        if (Strings.Asc(Strings.Right(a, 1)) < 33)
                        {
                            a = Strings.Left(a, a.Length - 1);
                        }

                        if (Strings.Asc(Strings.Left(a, 1)) < 33)
                        {
                            a = Strings.Right(a, a.Length - 1);
                        }

                        // The markers hold the 1-based InStr position, so 0 means not found and
                        // any positive value means the keyword occurred on this line or an earlier
                        // one.
                        var aU = a.ToUpper();
                        if (IstType == 0)
                        {
                            // Any line whose upper-case text contains TYPE opens a block. The
                            // marker stays set until an END_TYPE line is seen.
                            IstType = Strings.InStr(1, aU, @"TYPE", CompareMethod.Binary);
                        }

                        if (IsType == 0 & IstType > 0)
                        {
                            IsType = Strings.InStr(1, aU, @"END_TYPE", CompareMethod.Binary);
                        }

                        if (ZeigerIn == 0)
                        {
                            ZeigerIn = Strings.InStr(1, aU, "STRUCT", CompareMethod.Binary);
                        }

                        if (Zeigerstruct == 0 & ZeigerIn > 0)
                        {
                            Zeigerstruct = Strings.InStr(1, aU, "END_STRUCT", CompareMethod.Binary);
                        }

                        // Inside an open block, the first line (the TYPE line itself) gives the
                        // name: TYPE and colons are removed, so "TYPE MOTOR :" becomes "MOTOR".
                        // Later lines have the upper-case STRUCT keywords removed and are appended
                        // without a separator; the semicolon ending each member keeps the members
                        // apart for CreateWerteArray.
                        if (IstType > 0 & IsType == 0)
                        {
                            if (!Ismyvartype)
                            {
                                TypeStruct = Strings.Replace(aU, @"TYPE", "", 1, -1, CompareMethod.Binary).Trim();
                                TypeStruct = Strings.Replace(TypeStruct, ":", "", 1, -1, CompareMethod.Binary).Trim();
                                Ismyvartype = true;
                            }
                            else
                            {
                                a = Strings.Replace(a, "END_STRUCT", "", 1, -1, CompareMethod.Binary);
                                a = Strings.Replace(a, "STRUCT", "", 1, -1, CompareMethod.Binary);
                                Type_text = Type_text + a;
                            }
                        }

                        // END_TYPE closes the block and resets the name flag. A type that
                        // collected no member text is not stored. Hashtable.Add throws on a name
                        // already stored, which ends the whole import in the catch below.
                        if (IsType > 0)
                        {
                            IstType = 0;
                            IsType = 0;
                            Ismyvartype = false;
                            if (Type_text.Length > 0)
                            {
                                TypesListe.Add(TypeStruct, Type_text);
                                Type_text = "";
                            }
                        }
                    }
                }

                // Resets the markers shared with the first pass before the second pass reuses
                // them.
                ZeigerIn = 0;
                Zeigerstruct = 0;
                IstType = 0;
                IsType = 0;
                // Collects the lines of a STRUCT ... END_STRUCT block during the second pass.
                string gesamtstruct = "";
                // Second pass: for each line it decides whether the line lies in a declaration
                // section (Gültig). If it does, a declaration with an AT address is parsed into
                // one or more Symbolliste entries.
                foreach (string _a in alledateien)
                {
                    string a = _a;
                    if (a.Length > 1)
                    {
                        // Tabs become spaces here, so the " AT" search below also matches a tab
                        // before AT. The first pass does no such replacement.
                        a = Strings.Replace(a, Microsoft.VisualBasic.Constants.vbTab.ToString(), " ".ToString(), 1, -1, CompareMethod.Binary);
                        if (Strings.Asc(Strings.Right(a, 1)) < 33)
                        {
                            a = Strings.Left(a, a.Length - 1);
                        }

                        if (Strings.Asc(Strings.Left(a, 1)) < 33)
                        {
                            a = Strings.Right(a, a.Length - 1);
                        }

                        var aU = a.ToUpper();
                        // A PROGRAM line sets the name prefix. The first 8 characters, the length
                        // of "PROGRAM ", are dropped, so "PROGRAM PLC_PRG" gives "PLC_PRG" and its
                        // variables are listed as "PLC_PRG.name". The marker is reset at once, so
                        // only the PROGRAM line itself is used.
                        if (IstProgram == 0)
                        {
                            IstProgram = Strings.InStr(1, aU, @"PROGRAM ", CompareMethod.Binary);
                        }

                        if (IsProgram == 0)
                        {
                            IsProgram = Strings.InStr(1, aU, @"END_PROGRAM", CompareMethod.Binary);
                        }

                        if (IstProgram > 0 & IsProgram == 0)
                        {
                            Type_Text = Strings.Right(a, a.Length - 8);
                            IstProgram = 0;
                        }

                        // END_PROGRAM clears the prefix and leaves the declaration section.
                        if (IsProgram > 0)
                        {
                            IsProgram = 0;
                            Type_Text = "";
                            Gültig = false;
                        }

                        // Only a line that is exactly "VAR" opens a plain section. VAR_INPUT,
                        // VAR_OUTPUT and similar headers do not match this test; VAR_GLOBAL is
                        // handled separately below.
                        if (Strings.Left(aU, 3) == "VAR" & a.Length == 3)
                        {
                            VarIn = 1;
                        }

                        // END_VAR is checked on every line. It closes the section and clears
                        // Gültig for that line, so the END_VAR line is not parsed as a
                        // declaration.
                        ZeigerOut = Strings.InStr(1, aU, "END_VAR", CompareMethod.Binary);
                        if (VarIn > 0 & ZeigerOut == 0)
                        {
                            Gültig = true;
                        }

                        if (ZeigerOut > 0)
                        {
                            ZeigerOut = 0;
                            VarIn = 0;
                            Gültig = false;
                        }

                        // VAR_GLOBAL sets the prefix "GLOBAL", so global variables appear as
                        // "GLOBAL.name", and it keeps Gültig on until the next END_VAR.
                        if (Istglobal == 0)
                        {
                            Istglobal = Strings.InStr(1, aU, @"VAR_GLOBAL", CompareMethod.Binary);
                        }

                        if (IsGlobal == 0 & Istglobal > 0)
                        {
                            IsGlobal = Strings.InStr(1, aU, @"END_VAR", CompareMethod.Binary);
                        }

                        if (Istglobal > 0 & IsGlobal == 0)
                        {
                            Type_Text = "GLOBAL";
                            Gültig = true;
                        }

                        if (IsGlobal > 0)
                        {
                            IsGlobal = 0;
                            Istglobal = 0;
                            Gültig = false;
                        }

                        // While a STRUCT block is open, lines are not parsed one by one but joined
                        // into gesamtstruct. On the END_STRUCT line, the joined text with its
                        // upper-case STRUCT keywords removed replaces a, and it is parsed only if
                        // the checks below leave Gültig true.
                        if (ZeigerIn == 0)
                        {
                            ZeigerIn = Strings.InStr(1, aU, "STRUCT", CompareMethod.Binary);
                        }

                        if (Zeigerstruct == 0 & ZeigerIn > 0)
                        {
                            Zeigerstruct = Strings.InStr(1, aU, "END_STRUCT", CompareMethod.Binary);
                        }

                        if (ZeigerIn > 0)
                        {
                            Gültig = false;
                            gesamtstruct = gesamtstruct + a;
                            if (Zeigerstruct > 0)
                            {
                                Zeigerstruct = 0;
                                ZeigerIn = 0;
                                a = gesamtstruct;
                                gesamtstruct = "";
                                a = Strings.Replace(a, "END_STRUCT", "", 1, -1, CompareMethod.Binary);
                                a = Strings.Replace(a, "STRUCT", "", 1, -1, CompareMethod.Binary);
                            }
                        }

                        // Inside a TYPE block nothing is parsed. When END_TYPE is seen, the
                        // markers reset and that line is let through, but it only yields an entry
                        // if it holds " AT".
                        if (IstType == 0)
                        {
                            IstType = Strings.InStr(1, aU, @"TYPE", CompareMethod.Binary);
                        }

                        if (IsType == 0 & IstType > 0)
                        {
                            IsType = Strings.InStr(1, aU, @"END_TYPE", CompareMethod.Binary);
                        }

                        if (IstType > 0 & IsType > 0)
                        {
                            IstType = 0;
                            IsType = 0;
                            Gültig = true;
                        }
                        else if (IstType > 0)
                        {
                            Gültig = false;
                        }

                        // Gültig is in general true inside a VAR or VAR_GLOBAL section and false
                        // inside STRUCT and TYPE blocks.
                        if (Gültig)
                        {
                            string comment = "";
                            // For "Start AT %IX0.0 : BOOL; (* motor on *)", the comment becomes
                            // "motor on" and a keeps only the declaration before "(*".
                            int _testzeiger = Strings.InStr(a, "(*", CompareMethod.Binary);
                            if (_testzeiger > 0)
                            {
                                comment = Strings.Right(a, a.Length - _testzeiger - 1).Trim();
                                if (_testzeiger > 0)
                                {
                                    a = Strings.Left(a, _testzeiger - 1);
                                }

                                comment = Strings.Replace(comment, "*)", "", 1, -1, CompareMethod.Binary).Trim();
                            }
                            else
                            {
                                comment = "";
                            }

                            // Only declarations containing " AT", in upper case as written,
                            // produce entries. Any other line in a valid section is ignored.
                            int _atTesterchen = Strings.InStr(a, " AT", CompareMethod.Binary);
                            if (_atTesterchen > 0)
                            {
                                // Both "ARRAY[" and "ARRAY [" are recognised; without either,
                                // start and stopi stay 0 and the loop below runs once.
                                int _arraytester = Strings.InStr(a, "ARRAY[", CompareMethod.Binary);
                                if (_arraytester == 0)
                                {
                                    _arraytester = Strings.InStr(a, "ARRAY [", CompareMethod.Binary);
                                }

                                int start = 0;
                                int stopi = 0;
                                if (_arraytester > 0)
                                {
                                    int _endPos = Strings.InStr(_arraytester, a, "]", CompareMethod.Binary);
                                    if (_endPos > 0)
                                    {
                                        // For "ARRAY[0..3] OF WORD", cd becomes "0  3" after
                                        // ARRAY[, ] and OF are removed and the dots are turned
                                        // into spaces. The text before the first space gives start
                                        // 0, and the trimmed rest gives stopi 3. Non-numeric
                                        // bounds read as 0.
                                        string cd = Strings.Mid(aU, _arraytester, _endPos - _arraytester);
                                        cd = Strings.Replace(cd, "ARRAY[", "", 1, -1, CompareMethod.Binary);
                                        cd = Strings.Replace(cd, "ARRAY [", "", 1, -1, CompareMethod.Binary);
                                        cd = Strings.Replace(cd, "]", "", 1, -1, CompareMethod.Binary);
                                        cd = Strings.Replace(cd, "OF", "", 1, -1, CompareMethod.Binary);
                                        cd = Strings.Replace(cd, ".", " ", 1, -1, CompareMethod.Binary);
                                        _endPos = Strings.InStr(1, cd, " ", CompareMethod.Binary);
                                        if (_endPos > 0)
                                        {
                                            start = (int)System.Math.Round(Conversion.Val(Strings.Left(cd, _endPos - 1).Trim()));
                                            stopi = (int)System.Math.Round(Conversion.Val(Strings.Right(cd, cd.Length - _endPos).Trim()));
                                        }
                                    }

                                    // The "ARRAY[..] OF" part is cut out, so "arr AT %IW10 :
                                    // ARRAY[0..3] OF WORD;" becomes "arr AT %IW10 :WORD;" and the
                                    // type parse below sees WORD.
                                    _endPos = Strings.InStr(_arraytester, a, "OF", CompareMethod.Binary);
                                    if (_endPos > 0)
                                    {
                                        string _p1 = Strings.Left(a, _arraytester - 1).Trim();
                                        string _p2 = Strings.Right(a, a.Length - _endPos - 1).Trim();
                                        a = _p1 + _p2;
                                    }
                                }

                                // Searched again because cutting out the array part can move "
                                // AT". The name is everything before it.
                                _atTesterchen = Strings.InStr(a, " AT", CompareMethod.Binary);
                                string atName = "";
                                if (_atTesterchen > 0)
                                {
                                    atName = Strings.Left(a, _atTesterchen - 1);
                                }

                                string Name = atName.Trim();
                                // Wos is the text after " AT". The first colon splits it into the
                                // address, for example "%IX2.3", and the upper-case type, for
                                // example "BOOL;". A declaration without a colon or with an empty
                                // address adds nothing.
                                string Wos = Strings.Right(a, a.Length - _atTesterchen - 2).Trim();
                                string Typ = "";
                                int _typzeiger = Strings.InStr(Wos, ":", CompareMethod.Binary);
                                if (_typzeiger > 0)
                                {
                                    Typ = Strings.Right(Wos, Wos.Length - _typzeiger).Trim().ToUpper();
                                    Wos = Strings.Left(Wos, _typzeiger - 1).Trim();
                                    if (Wos.Length > 0)
                                    {
                                        bool Isinput = false;
                                        bool IsOutput = false;
                                        int _bitoffset = 0;
                                        int _letterPos = 0;
                                        if (Strings.Left(Wos, 2) == @"%Q" | Strings.Left(Wos, 1) == "Q")
                                        {
                                            IsOutput = true;
                                        }

                                        if (Strings.Left(Wos, 2) == @"%I" | Strings.Left(Wos, 1) == "I")
                                        {
                                            Isinput = true;
                                        }

                                        // For "%IX2.3", X is at position 3 and dummy is "2.3". The
                                        // word is Val("2.") = 2 and the bit is the text after the
                                        // dot, 3.
                                        _bitoffset = Strings.InStr(Wos, "X", CompareMethod.Binary);
                                        string dummy;
                                        if (_bitoffset > 0)
                                        {
                                            dummy = Strings.Right(Wos, Wos.Length - _bitoffset);
                                            Wortoffset = (int)System.Math.Round(Conversion.Val(Strings.Left(dummy, Strings.InStr(dummy, ".", CompareMethod.Binary))));
                                            BitOffset = (int)System.Math.Round(Conversion.Val(Strings.Right(dummy, dummy.Length - Strings.InStr(dummy, ".", CompareMethod.Binary))));
                                        }

                                        // For "%QW5", the word is 5 and the bit is 0; Val reads
                                        // only the leading digits after W.
                                        _letterPos = Strings.InStr(Wos, "W", CompareMethod.Binary);
                                        if (_letterPos > 0)
                                        {
                                            Wortoffset = (int)System.Math.Round(Conversion.Val(Strings.Right(Wos, Wos.Length - _letterPos)));
                                            BitOffset = 0;
                                        }

                                        _letterPos = Strings.InStr(Wos, "B", CompareMethod.Binary);
                                        if (_letterPos > 0)
                                        {
                                            Wortoffset = (int)System.Math.Round(Conversion.Val(Strings.Right(Wos, Wos.Length - _letterPos)));
                                            BitOffset = 0;
                                            // A byte address is turned into a word address by
                                            // integer halving. For example, %IB6 becomes word 3
                                            // and %IB7 also becomes word 3. The bit offset is zero
                                            // for an even byte and 8 for an odd byte, so the two
                                            // bytes of one word stay apart.
                                            if (Wortoffset / 2 == Wortoffset / (double)2)
                                            {
                                                Wortoffset = Wortoffset / 2;
                                                BitOffset = 0;
                                            }
                                            else
                                            {
                                                Wortoffset = Wortoffset / 2;
                                                BitOffset = 8;
                                            }

                                            // The address is rewritten as a word address, so the
                                            // listed address shows the halved number; for example,
                                            // %IB7 is shown as %IW3.
                                            Wos = Wos.Replace("B", "W");
                                        }

                                        // A double word counts as two words: %QD2 gives word 4,
                                        // bit 0, and is shown as %QW4.
                                        _letterPos = Strings.InStr(Wos, "D", CompareMethod.Binary);
                                        if (_letterPos > 0)
                                        {
                                            Wortoffset = (int)System.Math.Round(Conversion.Val(Strings.Right(Wos, Wos.Length - _letterPos)) * 2d);
                                            BitOffset = 0;
                                            Wos = Wos.Replace("D", "W");
                                        }

                                        // While skip is true, the declaration itself is listed. It
                                        // becomes false only when a structure type has been
                                        // expanded into member entries.
                                        bool skip = true;
                                        // Runs once for a plain declaration (start = stopi = 0)
                                        // and once per index for an array, with each index one
                                        // word further on. For arr[0..3] at %IW10, the entries sit
                                        // at words 10 to 13 and are named arr[0] to arr[3].
                                        for (int i = start; i <= stopi; i++)
                                        {
                                            if (_arraytester != 0)
                                            {
                                                Name = atName + "[" + i.ToString() + "]";
                                            }
                                            else
                                            {
                                                Name = atName.Trim();
                                            }

                                            // The PROGRAM name or "GLOBAL" set above is put in
                                            // front of the variable name.
                                            if (Type_Text.Trim().Length > 0)
                                            {
                                                Name = Type_Text + "." + Name;
                                            }

                                            if (Typ.Length > 0)
                                            {
                                                // The trailing semicolon is dropped before the type
                                                // is compared.
                                                Typ = Strings.Replace(Typ, ";", "", 1, -1, CompareMethod.Binary).Trim();
                                                string TYPUp = Typ;
                                                switch (TYPUp ?? "")
                                                {
                                                    // The elementary types listed here keep skip true,
                                                    // so the variable is listed directly at its own
                                                    // address.
                                                    case "BOOL":
                                                    case "BYTE":
                                                    case "INT":
                                                    case "WORD":
                                                    case "REAL":
                                                    case "DWORD":
                                                    case "DINT":
                                                    case "TIME":
                                                    case "DATE":
                                                        {
                                                            skip = true;
                                                            break;
                                                        }

                                                    // Any other type is looked up in TypesListe. If it
                                                    // is found with text, CreateWerteArray adds one
                                                    // entry per member starting at the current offsets
                                                    // and moves the offsets past them, and a positive
                                                    // return value stops the variable itself from being
                                                    // listed. An unknown type is listed like an
                                                    // elementary one.
                                                    default:
                                                        {
                                                            if (TypesListe.Contains(TYPUp.ToUpper()))
                                                            {
                                                                string T = "";
                                                                T = Conversions.ToString(TypesListe[TYPUp.ToUpper()]);
                                                                if (T.Length > 0)
                                                                {
                                                                    var _z = CreateWerteArray(Name, T, Wos, ref Wortoffset, ref BitOffset);
                                                                    if (_z > 0)
                                                                    {
                                                                        skip = false;
                                                                    }
                                                                }
                                                            }

                                                            break;
                                                        }
                                                }
                                            }

                                            // The key puts the word, including the array index, in
                                            // the hundreds and the bit in the units, then adds
                                            // 100000 for outputs or 200000 for inputs; %IX2.3
                                            // gives 203 + 200000 = 200203. A word of 1000 or more
                                            // reaches the range used for outputs.
                                            if (Wos.Length > 0 & skip == true)
                                            {
                                                int id = 0;
                                                id = (Wortoffset + i) * 100 + BitOffset;
                                                if (IsOutput)
                                                {
                                                    id = id + 100000;
                                                }

                                                if (Isinput)
                                                {
                                                    id = id + 200000;
                                                }

                                                // A key that is already present, from an earlier
                                                // line or a structure member, keeps its first entry,
                                                // and this one is skipped.
                                                if (Symbolliste.Contains(id))
                                                {
                                                    continue;
                                                }

                                                var newVar = default(Var);
                                                newVar.Name = Name;
                                                newVar.WortOffset = Wortoffset + i;
                                                newVar.BitOffset = BitOffset;
                                                newVar.Comment = comment;
                                                newVar.Typ = Typ;
                                                if (_bitoffset > 0)
                                                {
                                                    // Left(Wos, 3) keeps a prefix such as "%IX", and the
                                                    // number is rebuilt from the computed offsets, with
                                                    // ".bit" appended only for X addresses.
                                                    newVar.Adresse = Strings.Left(Wos, 3) + (Wortoffset + i) + "." + BitOffset;
                                                }
                                                else
                                                {
                                                    newVar.Adresse = Strings.Left(Wos, 3) + (Wortoffset + i);
                                                }

                                                Symbolliste.Add(id, newVar);
                                            }
                                        }
                                    }
                                }
                            }
                        }
                    }
                }

                dgvResults.Rows.Clear();
                if (Symbolliste.Count > 0)
                {
                    dgvResults.Visible = true;
                    dgvResults.Rows.Clear();
                    // istsec alternates between 1 and 0, so the rows are coloured light green,
                    // light yellow, light green and so on.
                    int istsec = 0;
                    for (int i = 0; i <= Symbolliste.Count - 1; i++)
                    {
                        Var p;
                        object entry = Symbolliste.GetByIndex(i);
                        if (entry == null)
                        {
                            p = new Var();
                        }
                        else
                        {
                            p = (Var)entry;
                        }

                        // The column order is name, address, type, comment; dgvResults_MouseDown
                        // reads the copied cells by these positions.
                        var newRow = new object[] { p.Name, p.Adresse, p.Typ, p.Comment };
                        dgvResults.Rows.Add();
                        dgvResults[0, dgvResults.Rows.Count - 1].Value = newRow[0];
                        dgvResults[1, dgvResults.Rows.Count - 1].Value = newRow[1];
                        dgvResults[2, dgvResults.Rows.Count - 1].Value = newRow[2];
                        dgvResults[3, dgvResults.Rows.Count - 1].Value = newRow[3];
                        istsec = istsec + 1;
                        if (istsec == 1)
                        {
                            for (int j = 0; j <= 3; j++)
                                dgvResults[j, dgvResults.Rows.Count - 1].Style.BackColor = Color.FromArgb(200, 255, 200);
                        }
                        else
                        {
                            for (int j = 0; j <= 3; j++)
                                dgvResults[j, dgvResults.Rows.Count - 1].Style.BackColor = Color.FromArgb(255, 255, 200);
                            istsec = 0;
                        }
                    }
                }

                dgvResults.Visible = true;
                UseWaitCursor = false;
            }
            catch (Exception ex)
            {
                UseWaitCursor = false;
                Interaction.MsgBox($"error !\r\n{ex.ToString()}", MsgBoxStyle.OkOnly);
            }

            // Runs after both success and error, so in every case the grid is visible and the wait
            // cursor is cleared.
            dgvResults.Visible = true;
            UseWaitCursor = false;
        }

        // Fügt ein Array (XXX : ARRAY[0..1] OF WORD;) der SymbolListe hinzu
        private int CreateWerteArray(string Name, string InString, string Wos, ref int Wortoffset, ref int BitOffset)
        {
            // Expands one structure variable. InString is the member text stored in TypesListe,
            // Name the full variable name and Wos its address. Each member becomes an entry
            // "Name.member" at the current Wortoffset and BitOffset, which are then advanced by
            // the member type. Because both are ref, the caller sees the position after the last
            // member, and the returned value is that final word offset.
            string typ = "";
            bool Isinput = false;
            bool IsOutput = false;
            // Bitoffset, with a lower-case o, holds InStr positions only and is distinct from the
            // BitOffset parameter, which is the running bit position.
            int Bitoffset = 0;
            // Same area test as in Aktualisieren; it adds the same 100000 or 200000 to every
            // member key.
            if (Strings.Left(Wos, 2) == @"%Q" | Strings.Left(Wos, 1) == "Q")
            {
                IsOutput = true;
            }

            if (Strings.Left(Wos, 2) == @"%I" | Strings.Left(Wos, 1) == "I")
            {
                Isinput = true;
            }

            // Removing every digit leaves only the address prefix: "%IX2.3" becomes "%IX." and
            // "%QW5" becomes "%QW". Member addresses are rebuilt from this prefix and the running
            // offsets.
            int i = 0;
            do
            {
                Wos = Strings.Replace(Wos, i.ToString(), "", 1, -1, CompareMethod.Binary);
                i = i + 1;
            }
            while (i <= 9);
            // Members are split on semicolons. Empty parts, and parts without a colon, add
            // nothing.
            string[] _Stelle = Strings.Split(InString, ";", -1, CompareMethod.Binary);
            foreach (string z in _Stelle)
            {
                if (z.Length > 0)
                {
                    Bitoffset = Strings.InStr(z, ":", CompareMethod.Binary);
                    if (Bitoffset > 0)
                    {
                        // For "A, B : BOOL", the type is "BOOL", and A and B each get an entry,
                        // one bit apart. The type text is compared case-sensitively as written in
                        // the file, so only upper-case elementary types get their own step size.
                        typ = Strings.Right(z, z.Length - Bitoffset).Trim();
                        string _Wort = Strings.Left(z, Bitoffset - 1);
                        var _StelleW = Strings.Split(_Wort, ",", -1, CompareMethod.Binary);
                        foreach (string str in _StelleW)
                        {
                            if (Wos.Length > 0)
                            {
                                int id = 0;
                                // Same key formula as in Aktualisieren, built from the running
                                // offsets without an array index.
                                id = Wortoffset * 100 + BitOffset;
                                if (IsOutput)
                                {
                                    id = id + 100000;
                                }

                                if (Isinput)
                                {
                                    id = id + 200000;
                                }

                                var newVar = default(Var);
                                newVar.Name = Name.Trim() + "." + str.Trim();
                                newVar.WortOffset = Wortoffset;
                                newVar.BitOffset = BitOffset;
                                newVar.Comment = "";
                                newVar.Typ = typ;
                                // Only a prefix with X gets a ".bit" suffix. The dot left in
                                // "%IX." is removed first, so a member at word 2, bit 4 is shown
                                // as "%IX2.4".
                                Bitoffset = Strings.InStr(Wos, "X", CompareMethod.Binary);
                                if (Bitoffset > 0)
                                {
                                    newVar.Adresse = Wos.Replace(".", "") + Wortoffset + "." + BitOffset;
                                }
                                else
                                {
                                    newVar.Adresse = Wos + Wortoffset;
                                }

                                // A member whose key is already taken is not added, but the
                                // offsets still advance past it.
                                if (!Symbolliste.Contains(id))
                                {
                                    Symbolliste.Add(id, newVar);
                                }

                                // Starting at word 10, bit 0, the members "A : WORD; B : REAL; C :
                                // INT;" land at words 10, 11 and 13, and the function returns 14.
                                // BOOL and BYTE advance only the bit, so two BYTE members share
                                // one word at bits 0 and 8.
                                switch (typ ?? "")
                                {
                                    case "BOOL":
                                        {
                                            BitOffset = BitOffset + 1;
                                            break;
                                        }

                                    case "BYTE":
                                        {
                                            BitOffset = BitOffset + 8;
                                            break;
                                        }

                                    case "INT":
                                    case "WORD":
                                        {
                                            Wortoffset = Wortoffset + 1;
                                            BitOffset = 0;
                                            break;
                                        }

                                    case "REAL":
                                    case "DINT":
                                        {
                                            Wortoffset = Wortoffset + 2;
                                            BitOffset = 0;
                                            break;
                                        }

                                    // Any other type, including DWORD, TIME or a structure name,
                                    // counts as one word.
                                    default:
                                        {
                                            Wortoffset = Wortoffset + 1;
                                            BitOffset = 0;
                                            break;
                                        }
                                }

                                // Bit positions of 16 and above roll into the next word; a BOOL at
                                // bit 15 moves the offsets to the next word, bit 0.
                                if (BitOffset > 15)
                                {
                                    BitOffset = 0;
                                    Wortoffset = Wortoffset + 1;
                                }
                            }
                        }
                    }
                }
            }

            // A structure at word 0 whose members advance only the bit returns 0, so the caller
            // also lists the variable itself.
            return Wortoffset;
        }

        /// <summary>
        /// Re-reads the current file. Button1 is enabled only while TextBox1 names an existing
        /// file.
        /// </summary>
        private void Button1_Click(object sender, EventArgs e)
        {
            Aktualisieren();
        }

        /// <summary>
        /// Each top-level control text, each column header and the form title is passed through
        /// GlobalFile.Language.GetString and replaced by the result. The designer texts starting
        /// with "*" are what gets passed in. If no path is set yet, the file dialog opens as soon
        /// as the form loads.
        /// </summary>
        private void Frm_CODESYS_TextImport_Load(object sender, EventArgs e)
        {
            GlobalFile.SetLanguageInForm(this);
            foreach (Control _c in Controls)
            {
                _c.Text = GlobalFile.Language.GetString(_c.Text);
            }

            foreach (DataGridViewColumn dgvc in dgvResults.Columns)
            {
                dgvc.HeaderCell.Value = GlobalFile.Language.GetString(Conversions.ToString(dgvc.HeaderCell.Value));
            }

            Text = GlobalFile.Language.GetString(Text);
            if (TextBox1.Text.Length == 0)
            {
                OpenDialog();
            }
        }

        /// <summary>
        /// Text of the last selection handed to a drag; dgvResults_MouseDown compares each new
        /// selection against it.
        /// </summary>
        private string nz = "";


        /// <summary>
        /// One listed variable: Name with its program or GLOBAL prefix and its array index or
        /// member name, Adresse as shown in the grid, Typ as parsed, and WortOffset and BitOffset
        /// as used to build its key.
        /// </summary>
        public struct Var
        {
            public string Name;
            public string Adresse;
            public string Typ;
            public int BitOffset;
            public int WortOffset;
            public string Comment;
        }

        /// <summary>
        /// A mouse press on the grid while cells are selected starts a copy drag whose data holds
        /// one text line per copied row. If the copied text equals the last text dragged, the press
        /// does nothing until the selection changes. Any exception, such as a row with fewer than
        /// four copied cells, is swallowed, and no drag starts.
        /// </summary>
        private void dgvResults_MouseDown(object sender, MouseEventArgs e)
        {
            try
            {
                if (dgvResults.GetCellCount(DataGridViewElementStates.Selected) > 0)
                {
                    var d = dgvResults.GetClipboardContent();
                    if (Operators.CompareString(d.GetText(), nz, false) != 0)
                    {
                        nz = d.GetText();
                    }
                    else
                    {
                        return;
                    }

                    string s = "";
                    // Rows are split on carriage returns and cells on tabs, matching the text
                    // produced by GetClipboardContent.
                    string[] strSpl = Strings.Split(nz, "\r", -1, CompareMethod.Binary);
                    if (strSpl.Length > 0)
                    {
                        for (int i = 0, loopTo = strSpl.Length - 1; i <= loopTo; i++)
                        {
                            string[] strRow = Strings.Split(strSpl[i], Microsoft.VisualBasic.Constants.vbTab.ToString(), -1, CompareMethod.Binary);
                            if (strRow.Length > 0)
                            {
                                // For a row "Start", "%IX0.3", "BOOL", "motor on" with both boxes
                                // checked and Kanalnr 2, the line is "VDF_INSERT;CODESYS;Start
                                // {%IX0.3} //motor on;BOOL;2;%IX0.3;" followed by a carriage
                                // return.
                                s = s + "VDF_INSERT;";
                                s = s + "CODESYS;";
                                string temp = strRow[0];
                                // The address in braces and the comment after // are added to the
                                // name field only when their box is checked and the cell is not
                                // blank.
                                if (chkUseAdress.Checked && strRow[1].Trim().Length > 0)
                                {
                                    temp += " {" + strRow[1].Trim() + "}";
                                }

                                if (chkUseComments.Checked && strRow[3].Trim().Length > 0)
                                {
                                    temp += " //" + strRow[3].Trim();
                                }

                                // Semicolons in the name field become spaces because the semicolon
                                // separates the fields.
                                s = s + Strings.Replace(temp, ";", " ", 1, -1, CompareMethod.Binary);
                                s = s + ";";
                                s = s + strRow[2] + ";";
                                s = s + Kanalnr + ";";
                                s = s + strRow[1] + ";";
                                s = s + Microsoft.VisualBasic.Constants.vbCr.ToString();
                            }
                        }
                    }

                    if (s.Length > 0)
                    {
                        // DoDragDrop blocks until the drop completes or is cancelled.
                        dgvResults.DoDragDrop(s, DragDropEffects.Copy);
                    }
                }
            }
            catch (Exception)
            {
            }
        }

        /// <summary>
        /// Closes the form. The button also carries DialogResult.Cancel, so a caller that shows the
        /// form modally gets Cancel.
        /// </summary>
        private void btnCancel_Click(object sender, EventArgs e)
        {
            Close();
        }

        /// <summary>
        /// Button1 stays disabled while the path is empty or names no existing file, so a refresh
        /// never starts on a path that is known to be missing.
        /// </summary>
        private void TextBox1_TextChanged(object sender, EventArgs e)
        {
            if (TextBox1.Text.Length == 0)
            {
                Button1.Enabled = false;
                return;
            }

            if (!File.Exists(TextBox1.Text))
            {
                Button1.Enabled = false;
                return;
            }

            Button1.Enabled = true;
        }

        private void OpenFileDialog1_FileOk(object sender, System.ComponentModel.CancelEventArgs e)
        {
        }

        private void dgvResults_CellContentClick(object sender, DataGridViewCellEventArgs e)
        {
        }

        /// <summary>
        /// Holds the single search window. A new one is created only when none exists or the last
        /// one has been disposed.
        /// </summary>
        private frmSearch m_searchWindow;
        private void chkUseComments_CheckedChanged(object sender, EventArgs e)
        {
        }

        /// <summary>
        /// The grid is passed by reference and written back through the dgvResults property, whose
        /// setter re-attaches the grid handlers to whatever grid comes back. A search window that
        /// is still open is neither reopened nor brought to the front.
        /// </summary>
        private void Button3_Click(object sender, EventArgs e)
        {
            if (m_searchWindow == null || m_searchWindow.IsDisposed)
            {
                DataGridView grid = dgvResults;
                m_searchWindow = new frmSearch(ref grid, false);
                dgvResults = grid;
                m_searchWindow.Show();
            }
        }
    }
}
