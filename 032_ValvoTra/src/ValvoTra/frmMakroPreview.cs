/*
 * Lists the macros found as .bmp files in the VisMakro folder under GlobalFile.AppPath and
 * previews the selected one, with its fields drawn onto the image. Depending on the mode given to
 * the constructor, the dialog either loads the chosen macro into a picture window or deletes it.
 * The constructor wires the form events, builds the controls and shows only the button for that
 * mode. Load then translates the texts, stores the current change flag and fills the list, and
 * only afterwards hooks CurrentCellChanged, so each later row selection redraws the preview
 * through ShowMakroPreview. Closing saves the form state and puts the change flag back to its
 * value at load.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.Drawing;
using System.IO;
using System.Runtime.CompilerServices;
using System.Windows.Forms;
using Microsoft.VisualBasic.CompilerServices;

namespace ValvoTra {
    /// <summary>
    /// Dialog form whose controls are held in properties, so the click and size handlers are
    /// attached whenever the designer assigns a control.
    /// </summary>
    [Microsoft.VisualBasic.CompilerServices.DesignerGenerated()]
    public class frmMakroPreview : Form {

        // Das UserControl überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
        [System.Diagnostics.DebuggerNonUserCode()]
        protected override void Dispose(bool disposing) {
            // base.Dispose sits in finally, so the form itself is still disposed if disposing the
            // component container throws.
            try {
                if (disposing && components is object) {
                    components.Dispose();
                }
            } finally {
                base.Dispose(disposing);
            }
        }

        // Für den Windows Form-Designer ist die folgende Prozedur erforderlich
        // Sie kann mit dem Windows Form-Designer modifiziert werden.  
        // Verwenden Sie nicht den Code-Editor zur Bearbeitung.
        [System.Diagnostics.DebuggerStepThrough()]
        private void InitializeComponent() {
            var DataGridViewCellStyle1 = new DataGridViewCellStyle();
            btnCancel = new Button();
            btnOK = new Button();
            grpMakroList = new GroupBox();
            dgvMakroList = new DataGridView();
            clmMakro = new DataGridViewTextBoxColumn();
            grpPreview = new GroupBox();
            picPreview = new PictureBox();
            btnDeleteMakro = new Button();
            DataGridViewTextBoxColumn1 = new DataGridViewTextBoxColumn();
            grpMakroList.SuspendLayout();
            ((ISupportInitialize)dgvMakroList).BeginInit();
            grpPreview.SuspendLayout();
            ((ISupportInitialize)picPreview).BeginInit();
            SuspendLayout();

            // btnCancel
            btnCancel.Anchor = AnchorStyles.Bottom | AnchorStyles.Right;
            btnCancel.DialogResult = DialogResult.Cancel;
            btnCancel.Location = new Point(271, 203);
            btnCancel.Name = "btnCancel";
            btnCancel.Size = new Size(108, 29);
            btnCancel.TabIndex = 6;
            btnCancel.Text = "*btnClose";
            btnCancel.TextImageRelation = TextImageRelation.ImageBeforeText;
            btnCancel.UseVisualStyleBackColor = true;

            // btnOK
            btnOK.Anchor = AnchorStyles.Bottom | AnchorStyles.Right;
            btnOK.DialogResult = DialogResult.OK;
            btnOK.Image = My.Resources.Resources.plus;
            btnOK.Location = new Point(157, 203);
            btnOK.Name = "btnOK";
            btnOK.Size = new Size(108, 29);
            btnOK.TabIndex = 5;
            btnOK.Text = "*frmMakroPreview_btnInsert";
            btnOK.TextAlign = ContentAlignment.MiddleRight;
            btnOK.TextImageRelation = TextImageRelation.ImageBeforeText;
            btnOK.UseVisualStyleBackColor = true;

            // grpMakroList
            grpMakroList.Anchor = AnchorStyles.Top | AnchorStyles.Bottom | AnchorStyles.Left;
            grpMakroList.Controls.Add(dgvMakroList);
            grpMakroList.Location = new Point(9, 5);
            grpMakroList.Name = "grpMakroList";
            grpMakroList.Size = new Size(142, 192);
            grpMakroList.TabIndex = 7;
            grpMakroList.TabStop = false;
            grpMakroList.Text = "*frmMakroPreview_grpMakroList";

            // dgvMakroList
            dgvMakroList.AllowUserToAddRows = false;
            dgvMakroList.AllowUserToDeleteRows = false;
            dgvMakroList.AllowUserToResizeColumns = false;
            dgvMakroList.AllowUserToResizeRows = false;
            dgvMakroList.Anchor = AnchorStyles.Top | AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right;
            dgvMakroList.BackgroundColor = Color.White;
            dgvMakroList.ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.AutoSize;
            dgvMakroList.ColumnHeadersVisible = false;
            dgvMakroList.Columns.AddRange(new DataGridViewColumn[] { clmMakro });
            DataGridViewCellStyle1.Alignment = DataGridViewContentAlignment.MiddleLeft;
            DataGridViewCellStyle1.BackColor = SystemColors.Window;
            DataGridViewCellStyle1.Font = new Font("Microsoft Sans Serif", 8.25f, FontStyle.Regular, GraphicsUnit.Point, Conversions.ToByte(0));
            DataGridViewCellStyle1.ForeColor = SystemColors.ControlText;
            DataGridViewCellStyle1.SelectionBackColor = Color.FromArgb(0, 114, 188);
            DataGridViewCellStyle1.SelectionForeColor = SystemColors.HighlightText;
            DataGridViewCellStyle1.WrapMode = DataGridViewTriState.False;
            dgvMakroList.DefaultCellStyle = DataGridViewCellStyle1;
            dgvMakroList.Location = new Point(10, 19);
            dgvMakroList.MultiSelect = false;
            dgvMakroList.Name = "dgvMakroList";
            dgvMakroList.RowHeadersVisible = false;
            dgvMakroList.SelectionMode = DataGridViewSelectionMode.FullRowSelect;
            dgvMakroList.Size = new Size(126, 167);
            dgvMakroList.StandardTab = true;
            dgvMakroList.TabIndex = 0;

            // clmMakro
            clmMakro.AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill;
            clmMakro.HeaderText = "*frmMakroPreview_clmMakro";
            clmMakro.Name = "clmMakro";
            clmMakro.ReadOnly = true;
            clmMakro.Resizable = DataGridViewTriState.False;

            // grpPreview
            grpPreview.Anchor = AnchorStyles.Top | AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right;
            grpPreview.Controls.Add(picPreview);
            grpPreview.Location = new Point(159, 5);
            grpPreview.Name = "grpPreview";
            grpPreview.Size = new Size(220, 192);
            grpPreview.TabIndex = 8;
            grpPreview.TabStop = false;
            grpPreview.Text = "*frmMakroPreview_grpPreview";

            // picPreview
            picPreview.Anchor = AnchorStyles.Top | AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right;
            picPreview.BackgroundImageLayout = ImageLayout.Center;
            picPreview.Location = new Point(13, 21);
            picPreview.Name = "picPreview";
            picPreview.Size = new Size(201, 165);
            picPreview.TabIndex = 0;
            picPreview.TabStop = false;

            // btnDeleteMakro
            btnDeleteMakro.Anchor = AnchorStyles.Bottom | AnchorStyles.Right;
            btnDeleteMakro.Image = My.Resources.Resources._24_em_cross;
            btnDeleteMakro.Location = new Point(157, 203);
            btnDeleteMakro.Name = "btnDeleteMakro";
            btnDeleteMakro.Size = new Size(108, 29);
            btnDeleteMakro.TabIndex = 9;
            btnDeleteMakro.Text = "*Picture_Delete";
            btnDeleteMakro.TextAlign = ContentAlignment.MiddleRight;
            btnDeleteMakro.TextImageRelation = TextImageRelation.ImageBeforeText;
            btnDeleteMakro.UseVisualStyleBackColor = true;

            // DataGridViewTextBoxColumn1
            DataGridViewTextBoxColumn1.AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill;
            DataGridViewTextBoxColumn1.HeaderText = "*frmMakroPreview_clmMakro";
            DataGridViewTextBoxColumn1.Name = "DataGridViewTextBoxColumn1";
            DataGridViewTextBoxColumn1.ReadOnly = true;
            DataGridViewTextBoxColumn1.Resizable = DataGridViewTriState.False;

            // frmMakroPreview
            AutoScaleDimensions = new SizeF(6.0f, 13.0f);
            AutoScaleMode = AutoScaleMode.Font;
            BackColor = Color.FromArgb(222, 222, 222);
            ClientSize = new Size(387, 238);
            Controls.Add(btnDeleteMakro);
            Controls.Add(grpPreview);
            Controls.Add(grpMakroList);
            Controls.Add(btnCancel);
            Controls.Add(btnOK);
            KeyPreview = true;
            MinimizeBox = false;
            MinimumSize = new Size(395, 272);
            Name = "frmMakroPreview";
            ShowIcon = false;
            ShowInTaskbar = false;
            StartPosition = FormStartPosition.Manual;
            Text = "*frmMakroPreview";
            grpMakroList.ResumeLayout(false);
            ((ISupportInitialize)dgvMakroList).EndInit();
            grpPreview.ResumeLayout(false);
            ((ISupportInitialize)picPreview).EndInit();
            ResumeLayout(false);
        }

        /// <summary>
        /// The setter removes the handler from the old button before attaching it to the new one,
        /// so a reassigned button never fires btnCancel_Click twice or from the old instance;
        /// delegates for the same method on the same instance compare equal, which makes the
        /// removal work.
        /// </summary>
        internal virtual Button btnCancel {
            get {
                return _btnCancel;
            }

            // Synchronized locks on this form instance for the duration of the setter.
            [MethodImpl(MethodImplOptions.Synchronized)]
            set {
                EventHandler DynamicClickEventHandler = new EventHandler(btnCancel_Click);
                if (_btnCancel is object) {
                    _btnCancel.Click -= DynamicClickEventHandler;
                }

                _btnCancel = value;
                if (_btnCancel is object) {
                    _btnCancel.Click += DynamicClickEventHandler;
                }
            }
        }

        /// <summary>
        /// Same detach-then-attach pattern as btnCancel, here for btnOK_Click.
        /// </summary>
        internal virtual Button btnOK {
            get {
                return _btnOK;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set {
                EventHandler DynamicClickEventHandler = new EventHandler(btnOK_Click);
                if (_btnOK is object) {
                    _btnOK.Click -= DynamicClickEventHandler;
                }

                _btnOK = value;
                if (_btnOK is object) {
                    _btnOK.Click += DynamicClickEventHandler;
                }
            }
        }

        internal virtual GroupBox grpMakroList {
            get {
                return _grpMakroList;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set {
                _grpMakroList = value;
            }
        }

        internal virtual GroupBox grpPreview {
            get {
                return _grpPreview;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set {
                _grpPreview = value;
            }
        }

        /// <summary>
        /// Keeps picPreview_SizeChanged attached, so the Zoom/Center choice is rechecked whenever
        /// the picture box is resized by anchoring.
        /// </summary>
        internal virtual PictureBox picPreview {
            get {
                return _picPreview;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set {
                EventHandler DynamicHandler = new EventHandler(picPreview_SizeChanged);
                if (_picPreview is object) {
                    _picPreview.SizeChanged -= DynamicHandler;
                }

                _picPreview = value;
                if (_picPreview is object) {
                    _picPreview.SizeChanged += DynamicHandler;
                }
            }
        }

        /// <summary>
        /// Attaches the hover highlight handlers, which swap a row's style while the mouse is over
        /// one of its cells.
        /// </summary>
        internal virtual DataGridView dgvMakroList {
            get {
                return _dgvMakroList;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set {
                DataGridViewCellEventHandler DynamicCellMouseLeaveEventHandler = new DataGridViewCellEventHandler(dgvFields_CellMouseLeave);
                DataGridViewCellEventHandler DynamicCellMouseEnterEventHandler = new DataGridViewCellEventHandler(dgvFields_CellMouseEnter);
                if (_dgvMakroList is object) {
                    _dgvMakroList.CellMouseLeave -= DynamicCellMouseLeaveEventHandler;
                    _dgvMakroList.CellMouseEnter -= DynamicCellMouseEnterEventHandler;
                }

                _dgvMakroList = value;
                if (_dgvMakroList is object) {
                    _dgvMakroList.CellMouseLeave += DynamicCellMouseLeaveEventHandler;
                    _dgvMakroList.CellMouseEnter += DynamicCellMouseEnterEventHandler;
                }
            }
        }

        internal virtual DataGridViewTextBoxColumn clmMakro {
            get {
                return _clmMakro;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set {
                _clmMakro = value;
            }
        }

        internal virtual DataGridViewTextBoxColumn DataGridViewTextBoxColumn1 {
            get {
                return _DataGridViewTextBoxColumn1;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set {
                _DataGridViewTextBoxColumn1 = value;
            }
        }

        /// <summary>
        /// Same detach-then-attach pattern, wiring btnDeleteMakro_Click.
        /// </summary>
        internal virtual Button btnDeleteMakro {
            get {
                return _btnDeleteMakro;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set {
                EventHandler DynamicClickEventHandler = new EventHandler(btnDeleteMakro_Click);
                if (_btnDeleteMakro is object) {
                    _btnDeleteMakro.Click -= DynamicClickEventHandler;
                }

                _btnDeleteMakro = value;
                if (_btnDeleteMakro is object) {
                    _btnDeleteMakro.Click += DynamicClickEventHandler;
                }
            }
        }

        // Designer ist für die modifizierung erforderlich.
        // Sie ist mit dem Objekt-Inspektor änderbar.
        private IContainer components;
        [AccessedThroughProperty("btnCancel")]
        private Button _btnCancel;
        [AccessedThroughProperty("btnOK")]
        private Button _btnOK;
        [AccessedThroughProperty("grpMakroList")]
        private GroupBox _grpMakroList;
        [AccessedThroughProperty("grpPreview")]
        private GroupBox _grpPreview;
        [AccessedThroughProperty("picPreview")]
        private PictureBox _picPreview;
        [AccessedThroughProperty("dgvMakroList")]
        private DataGridView _dgvMakroList;
        [AccessedThroughProperty("clmMakro")]
        private DataGridViewTextBoxColumn _clmMakro;
        [AccessedThroughProperty("DataGridViewTextBoxColumn1")]
        private DataGridViewTextBoxColumn _DataGridViewTextBoxColumn1;
        [AccessedThroughProperty("btnDeleteMakro")]
        private Button _btnDeleteMakro;
        /// <summary>
        /// Value of GlobalFile.ChangeFlag() taken in Load, written back in FormClosing, including
        /// after a macro was loaded.
        /// </summary>
        private bool _ChangeFlagBefore;
        /// <summary>
        /// Row style used while the mouse is over a row; created in Load, so it is null before the
        /// form is shown.
        /// </summary>
        private DataGridViewCellStyle _MouseOverCellStyle;
        /// <summary>
        /// Window that receives the loaded macro; when null, btnOK_Click falls back to
        /// GlobalFile.frmMain0.currentPicture.
        /// </summary>
        private FrmBild _ParentPicture;
        /// <summary>
        /// Chooses which action button the constructor shows and which button Return triggers.
        /// </summary>
        private MakroDialogMode _DialogMode;

        /// <summary>
        /// Runs however the form closes, whether from either button, Escape or the window's close
        /// box.
        /// </summary>
        private void frmMakroPreview_FormClosing(object sender, FormClosingEventArgs e) {
            GlobalFile.SaveFormState(this, "");
            GlobalFile.SetChangeFlag(_ChangeFlagBefore);
        }

        /// <summary>
        /// Attached to KeyDown despite its name; KeyPreview is true, so the form sees Escape and
        /// Return before the grid does.
        /// </summary>
        private void frmMakroPreview_KeyUp(object sender, KeyEventArgs e) {
            // Fenster schliessen (Esc) oder Makro laden bzw. löschen (Return)

            switch (e.KeyCode) {
                case Keys.Escape: {
                        e.Handled = true;
                        btnCancel.PerformClick();
                        break;
                    }

                case Keys.Return: {
                        e.Handled = true;
                        // Return triggers whichever action button the constructor made visible for
                        // this mode.
                        switch (_DialogMode) {
                            case MakroDialogMode.LoadMakro: {
                                    btnOK.PerformClick();
                                    break;
                                }

                            case MakroDialogMode.DeleteMakro: {
                                    btnDeleteMakro.PerformClick();
                                    break;
                                }
                        }

                        break;
                    }
            }
        }

        /// <summary>
        /// Only the form's direct children are translated: the buttons and group box captions, not
        /// the grid or picture box nested inside the groups.
        /// </summary>
        private void frmMakroPreview_Load(object sender, EventArgs e) {
            GlobalFile.LoadFormState(this, "");
            foreach (Control ctrl in Controls)
                ctrl.Text = GlobalFile.Language.GetString(ctrl.Text);
            _ChangeFlagBefore = GlobalFile.ChangeFlag();
            _MouseOverCellStyle = new DataGridViewCellStyle();
            _MouseOverCellStyle.BackColor = Color.FromArgb(255, 123, 180, 217);
            // This overrides the Enabled value set in the constructor. In DeleteMakro mode btnOK
            // may become enabled here but stays hidden.
            if (GlobalFile.frmMain0.currentPicture != null) {
                btnOK.Enabled = true;
            }
            else {
                btnOK.Enabled = false;
            }

            FillMakroList();
            // Hooked only after FillMakroList, so setting RowCount does not trigger previews while
            // the list is built; FillMakroList shows the first row itself.
            dgvMakroList.CurrentCellChanged += dgvMakroList_CurrentCellChanged;
        }

        /// <summary>
        /// One row per .bmp file, holding the name without extension, in the order
        /// Directory.GetFiles returns. For example A.bmp and B.bmp give rows "A" and "B" and
        /// preview "A". If the folder is missing, the list stays empty and no preview is shown.
        /// </summary>
        private void FillMakroList() {
            string MakroPath = Path.Combine(GlobalFile.AppPath, "VisMakro");
            if (Directory.Exists(MakroPath)) {
                string[] Files = Directory.GetFiles(MakroPath, "*.bmp");
                dgvMakroList.RowCount = Files.Length;
                for (int i = 0, loopTo = dgvMakroList.RowCount - 1; i <= loopTo; i++) {
                    dgvMakroList[0, i].Value = Path.GetFileNameWithoutExtension(Files[i]);
                }
            }

            if (dgvMakroList.RowCount > 0 && dgvMakroList[0, 0].Value is object) {
                ShowMakroPreview(dgvMakroList[0, 0].Value.ToString());
            }
        }

        /// <summary>
        /// The .bmp supplies the background, and the matching .Mkr file, with the .Mke file when
        /// present, supplies the fields drawn on it.
        /// </summary>
        private void ShowMakroPreview(string MakroName) {
            try {
                string MakroPath = Path.Combine(GlobalFile.AppPath, "VisMakro");

                #region Picture

                if (File.Exists(Path.Combine(MakroPath, MakroName + ".bmp"))) {
                    var fs = File.OpenRead(Path.Combine(MakroPath, MakroName + ".bmp"));
                    // new Bitmap(img) copies the pixels, so the preview no longer depends on the
                    // file stream, which is closed right after.
                    using (var img = Image.FromStream(fs)) {
                        picPreview.BackgroundImage = new Bitmap(img);
                    }
                    fs.Close(); fs.Dispose();
                }

                // If the .bmp is missing, the previous image stays in place; if there was none,
                // nothing is drawn.
                if (picPreview.BackgroundImage is null) {
                    return;
                }

                // Zoom is used when the image exceeds the box in either dimension. In a 201x165
                // box, a 300x100 image is zoomed and a 150x100 image is centred.
                if (picPreview.BackgroundImage.Width > picPreview.Width || picPreview.BackgroundImage.Height > picPreview.Height) {
                    picPreview.BackgroundImageLayout = ImageLayout.Zoom;
                }
                else {
                    picPreview.BackgroundImageLayout = ImageLayout.Center;
                }

                #endregion

                if (File.Exists(Path.Combine(MakroPath, MakroName + ".Mkr"))) {
                    // Makro- und Options-Dateien laden
                    var sr = new FileStream(Path.Combine(MakroPath, MakroName + ".Mkr"), FileMode.Open, FileAccess.Read);
                    // The array is sr.Length long (Length - 1 + 1); a 120-byte file gives 120
                    // bytes, read in one call.
                    var m_data = new byte[Conversions.ToInteger(sr.Length - 1) + 1];
                    sr.Read(m_data, 0, Conversions.ToInteger(sr.Length));
                    sr.Close(); sr.Dispose();

                    // Stays null when no .Mke file exists, and is passed to setFieldProperties
                    // that way.
                    byte[] o_data = null;
                    if (File.Exists(Path.Combine(MakroPath, MakroName + ".Mke"))) {
                        sr = new FileStream(Path.Combine(MakroPath, MakroName + ".Mke"), FileMode.Open, FileAccess.Read);
                        o_data = new byte[Conversions.ToInteger(sr.Length - 1) + 1];
                        sr.Read(o_data, 0, o_data.Length);
                        sr.Close(); sr.Dispose();
                    }

                    List<Feld> FieldList = new List<Feld>();
                    FieldList = GlobalFile.setFieldProperties(m_data, o_data, null, 0);
                    m_data = null;
                    foreach (Feld Field in FieldList) {
                        // Each field paints into the background bitmap itself at its own
                        // Left/Top/Width/Height rectangle, changing the shown image in place.
                        Field.DrawToBitmap((Bitmap)picPreview.BackgroundImage, Rectangle.FromLTRB(Field.Left, Field.Top, Field.Left + Field.Width, Field.Top + Field.Height));
                    }
                }
            }
            catch (Exception ex) {
                // Any read or draw error is only logged; the preview keeps whatever was already
                // drawn.
                GlobalFile.WriteToErrorLog(ex.ToString());
            }
        }

        /// <summary>
        /// The checks skip the case where no cell is current, for example after the last row was
        /// removed.
        /// </summary>
        private void dgvMakroList_CurrentCellChanged(object sender, EventArgs e) {
            if (dgvMakroList.CurrentCell is object && dgvMakroList[0, dgvMakroList.CurrentCell.RowIndex] is object && dgvMakroList[0, dgvMakroList.CurrentCell.RowIndex].Value is object) {
                ShowMakroPreview(dgvMakroList[0, dgvMakroList.CurrentCell.RowIndex].Value.ToString());
            }
        }

        /// <summary>
        /// Applies the same Zoom/Center rule as ShowMakroPreview, so resizing the dialog keeps the
        /// preview fitted.
        /// </summary>
        private void picPreview_SizeChanged(object sender, EventArgs e) {
            if (picPreview.BackgroundImage is object) {
                if (picPreview.BackgroundImage.Width > picPreview.Width || picPreview.BackgroundImage.Height > picPreview.Height) {
                    picPreview.BackgroundImageLayout = ImageLayout.Zoom;
                }
                else {
                    picPreview.BackgroundImageLayout = ImageLayout.Center;
                }
            }
        }

        /// <summary>
        /// Index -1 means a header cell, which has no row to restyle.
        /// </summary>
        private void dgvFields_CellMouseEnter(object sender, DataGridViewCellEventArgs e) {
            if (e.RowIndex > -1 & e.ColumnIndex > -1)
                ((DataGridView)sender).Rows[e.RowIndex].DefaultCellStyle = _MouseOverCellStyle;
        }

        /// <summary>
        /// Puts the row back to the grid's default style, undoing dgvFields_CellMouseEnter.
        /// </summary>
        private void dgvFields_CellMouseLeave(object sender, DataGridViewCellEventArgs e) {
            if (e.RowIndex > -1 & e.ColumnIndex > -1)
                ((DataGridView)sender).Rows[e.RowIndex].DefaultCellStyle = ((DataGridView)sender).DefaultCellStyle;
        }

        /// <summary>
        /// The selected macro name is passed by writing it into this form's Text and calling
        /// loadMakro with the form as sender. _ParentPicture takes priority over the main window's
        /// current picture. The dialog closes in every case, even when nothing was selected.
        /// </summary>
        private void btnOK_Click(object sender, EventArgs e) {
            if (_ParentPicture is object) {
                if (dgvMakroList.CurrentCell is object && dgvMakroList.CurrentCell.Value is object) {
                    this.Text = dgvMakroList.CurrentCell.Value.ToString();
                    _ParentPicture.loadMakro(this, null);
                }
            }
            else if (GlobalFile.frmMain0.currentPicture is object) {
                if (dgvMakroList.CurrentCell is object && dgvMakroList.CurrentCell.Value is object) {
                    this.Text = dgvMakroList.CurrentCell.Value.ToString();
                    GlobalFile.frmMain0.currentPicture.loadMakro(this, null);
                }
            }

            Close();
        }

        private void btnCancel_Click(object sender, EventArgs e) {
            Close();
        }

        /// <summary>
        /// The row is removed only when Makro.Delete returns 0. Removing it moves the current cell,
        /// and dgvMakroList_CurrentCellChanged then previews the next macro. After the last row is
        /// gone, the delete button is disabled and the preview image is disposed and cleared. The
        /// dialog stays open for further deletions.
        /// </summary>
        private void DeleteMakro() {
            if (dgvMakroList.CurrentCell is object && dgvMakroList.CurrentCell.Value is object) {
                if (Makro.Delete(dgvMakroList.CurrentCell.Value.ToString()) == 0) {
                    try {
                        dgvMakroList.Rows.RemoveAt(dgvMakroList.CurrentCell.RowIndex);
                        if (dgvMakroList.RowCount < 1) {
                            btnDeleteMakro.Enabled = false;
                            picPreview.BackgroundImage.Dispose();
                            picPreview.BackgroundImage = null;
                        }
                    }
                    catch (Exception ex) {
                        GlobalFile.WriteToErrorLog(ex.ToString());
                    }
                }
            }
        }

        /// <summary>
        /// The handlers are attached before InitializeComponent; Load, which needs the built
        /// controls, runs only when the form is shown.
        /// </summary>
        public frmMakroPreview(FrmBild pic, MakroDialogMode mode) {
            Resize += frmMakroPreview_Resize;
            FormClosing += frmMakroPreview_FormClosing;
            KeyDown += frmMakroPreview_KeyUp;
            Load += frmMakroPreview_Load;

            // Dieser Aufruf ist für den Windows Form-Designer erforderlich.
            InitializeComponent();

            _ParentPicture = pic;
            _DialogMode = mode;
            // Both action buttons share the same location, so only one is shown and brought to the
            // front. A mode other than these two leaves both buttons as the designer set them.
            switch (mode) {
                case var @case when @case == MakroDialogMode.LoadMakro: {
                        this.Text = GlobalFile.Language.GetString("*Field_Macro_Load");
                        btnOK.Enabled = true;
                        btnOK.Visible = true;
                        btnOK.BringToFront();
                        btnDeleteMakro.Enabled = false;
                        btnDeleteMakro.Visible = false;
                        btnDeleteMakro.SendToBack();
                        break;
                    }

                case var case1 when case1 == MakroDialogMode.DeleteMakro: {
                        this.Text = GlobalFile.Language.GetString("*Field_Macro_Delete");
                        btnOK.Enabled = false;
                        btnOK.Visible = false;
                        btnOK.SendToBack();
                        btnDeleteMakro.Enabled = true;
                        btnDeleteMakro.Visible = true;
                        btnDeleteMakro.BringToFront();
                        break;
                    }
            }
        }

        private void btnDeleteMakro_Click(object sender, EventArgs e) {
            DeleteMakro();
        }

        /// <summary>
        /// Splits the form width into thirds, with one for the list and two for the preview. At a
        /// width of 395, w is 131, the list group becomes 130 wide, and the preview group starts at
        /// 132 with a width of 242.
        /// </summary>
        private void frmMakroPreview_Resize(object sender, EventArgs e) {
            int w = this.Width / 3;
            grpMakroList.Width = w - 1;
            grpPreview.Left = w + 1;
            grpPreview.Width = w * 2 - 20;
        }
    }
}
