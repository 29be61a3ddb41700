/*
 * Lists the fields passed in through FieldList with their picture number, type and current field
 * number, proposes a new number for each, and writes those numbers into the Feld objects when the
 * dialog is closed with OK. The caller sets FieldList before showing the form. Load then
 * translates the captions and fills the grid through initFieldList. initFieldList asks
 * GetUsedFieldNumbers for the numbers already taken on each picture and GetFirstFreeFieldNr for
 * the lowest gap. Proposed numbers live only in the colNewFieldNr cells until RenumberFields
 * copies them back by row index, so grid rows and list entries must stay in the same order. The
 * grid can also be saved as a semicolon-separated CSV file.
 */
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.Drawing;
using System.IO;
using System.Windows.Forms;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;

namespace ValvoTra;

[DesignerGenerated()]
public class frmDoppelteFeldnummern : Form
{

    // Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    [DebuggerNonUserCode()]
    protected override void Dispose(bool disposing)
    {
        // InitializeComponent never assigns components, so the container branch is skipped; the
        // finally keeps base.Dispose running even if disposing the container throws.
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

    // Wird vom Windows Form-Designer benötigt.
	private System.ComponentModel.IContainer components;

    // Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    // Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    // Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    [DebuggerStepThrough()]
    private void InitializeComponent()
    {
        var DataGridViewCellStyle2 = new DataGridViewCellStyle();
        dgvFields = new DataGridView();
        colPicNr = new DataGridViewTextBoxColumn();
        colFieldType = new DataGridViewTextBoxColumn();
        colCurrentFieldNr = new DataGridViewTextBoxColumn();
        colNewFieldNr = new DataGridViewTextBoxColumn();
        lblText = new Label();
        btnCancel = new Button();
        btnOK = new Button();
        btnExportCSV = new Button();
        DataGridViewTextBoxColumn1 = new DataGridViewTextBoxColumn();
        DataGridViewTextBoxColumn2 = new DataGridViewTextBoxColumn();
        DataGridViewTextBoxColumn3 = new DataGridViewTextBoxColumn();
        DataGridViewTextBoxColumn4 = new DataGridViewTextBoxColumn();
        ((System.ComponentModel.ISupportInitialize)dgvFields).BeginInit();
        SuspendLayout();
        // 
        // dgvFields
        // 
        dgvFields.AllowUserToAddRows = false;
        dgvFields.AllowUserToDeleteRows = false;
        dgvFields.AllowUserToResizeRows = false;
        dgvFields.Anchor = AnchorStyles.Top | AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right;
        dgvFields.ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.AutoSize;
        dgvFields.Columns.AddRange(new DataGridViewColumn[] { colPicNr, colFieldType, colCurrentFieldNr, colNewFieldNr });
        DataGridViewCellStyle2.Alignment = DataGridViewContentAlignment.MiddleLeft;
        DataGridViewCellStyle2.BackColor = SystemColors.Window;
        DataGridViewCellStyle2.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25f, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, 0);
        DataGridViewCellStyle2.ForeColor = SystemColors.ControlText;
        DataGridViewCellStyle2.SelectionBackColor = SystemColors.Window;
        DataGridViewCellStyle2.SelectionForeColor = SystemColors.ControlText;
        DataGridViewCellStyle2.WrapMode = DataGridViewTriState.False;
        dgvFields.DefaultCellStyle = DataGridViewCellStyle2;
        dgvFields.Location = new System.Drawing.Point(12, 62);
        dgvFields.MultiSelect = false;
        dgvFields.Name = "dgvFields";
        dgvFields.ReadOnly = true;
        dgvFields.RowHeadersVisible = false;
        dgvFields.Size = new System.Drawing.Size(381, 280);
        dgvFields.TabIndex = 6;
        // 
        // colPicNr
        // 
        colPicNr.HeaderText = "*colPic";
        colPicNr.Name = "colPicNr";
        colPicNr.ReadOnly = true;
        colPicNr.SortMode = DataGridViewColumnSortMode.NotSortable;
        colPicNr.Width = 50;
        // 
        // colFieldType
        // 
        colFieldType.HeaderText = "*colType";
        colFieldType.Name = "colFieldType";
        colFieldType.ReadOnly = true;
        colFieldType.SortMode = DataGridViewColumnSortMode.NotSortable;
        colFieldType.Width = 150;
        // 
        // colCurrentFieldNr
        // 
        colCurrentFieldNr.HeaderText = "*colCurrentNr";
        colCurrentFieldNr.Name = "colCurrentFieldNr";
        colCurrentFieldNr.ReadOnly = true;
        colCurrentFieldNr.SortMode = DataGridViewColumnSortMode.NotSortable;
        colCurrentFieldNr.Width = 70;
        // 
        // colNewFieldNr
        // 
        colNewFieldNr.HeaderText = "*colNewNr";
        colNewFieldNr.Name = "colNewFieldNr";
        colNewFieldNr.ReadOnly = true;
        colNewFieldNr.SortMode = DataGridViewColumnSortMode.NotSortable;
        colNewFieldNr.Width = 70;
        // 
        // lblText
        // 
        lblText.Anchor = AnchorStyles.Top | AnchorStyles.Left | AnchorStyles.Right;
        lblText.Font = new System.Drawing.Font("Microsoft Sans Serif", 9.75f, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, 0);
        lblText.ForeColor = System.Drawing.Color.Red;
        lblText.Location = new System.Drawing.Point(15, 10);
        lblText.Name = "lblText";
        lblText.Size = new System.Drawing.Size(378, 49);
        lblText.TabIndex = 7;
        lblText.Text = "*frmDoppelteFeldnummern_Text";
        // 
        // btnCancel
        // 
        btnCancel.Anchor = AnchorStyles.Bottom | AnchorStyles.Right;
        btnCancel.DialogResult = DialogResult.Cancel;
        btnCancel.Image = My.Resources.Resources.btnCancel_24;
        btnCancel.Location = new System.Drawing.Point(285, 348);
        btnCancel.Name = "btnCancel";
        btnCancel.Size = new System.Drawing.Size(108, 29);
        btnCancel.TabIndex = 17;
        btnCancel.Text = "*btnCancel";
        btnCancel.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
        btnCancel.TextImageRelation = TextImageRelation.ImageBeforeText;
        btnCancel.UseVisualStyleBackColor = true;
        // 
        // btnOK
        // 
        btnOK.Anchor = AnchorStyles.Bottom | AnchorStyles.Right;
        btnOK.DialogResult = DialogResult.OK;
        btnOK.Image = My.Resources.Resources.btnOK_24;
        btnOK.Location = new System.Drawing.Point(171, 348);
        btnOK.Name = "btnOK";
        btnOK.Size = new System.Drawing.Size(108, 29);
        btnOK.TabIndex = 16;
        btnOK.Text = "*btnOK";
        btnOK.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
        btnOK.TextImageRelation = TextImageRelation.ImageBeforeText;
        btnOK.UseVisualStyleBackColor = true;
        // 
        // btnExportCSV
        // 
        btnExportCSV.Anchor = AnchorStyles.Bottom | AnchorStyles.Left;
        btnExportCSV.Image = My.Resources.Resources.text_export;
        btnExportCSV.Location = new System.Drawing.Point(12, 348);
        btnExportCSV.Name = "btnExportCSV";
        btnExportCSV.Size = new System.Drawing.Size(137, 29);
        btnExportCSV.TabIndex = 18;
        btnExportCSV.Text = "*frmDoppelteFeldnummern_btnExport";
        btnExportCSV.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
        btnExportCSV.TextImageRelation = TextImageRelation.ImageBeforeText;
        btnExportCSV.UseVisualStyleBackColor = true;
        // 
        // DataGridViewTextBoxColumn1
        // 
        DataGridViewTextBoxColumn1.HeaderText = "Bild";
        DataGridViewTextBoxColumn1.Name = "DataGridViewTextBoxColumn1";
        DataGridViewTextBoxColumn1.ReadOnly = true;
        DataGridViewTextBoxColumn1.SortMode = DataGridViewColumnSortMode.NotSortable;
        DataGridViewTextBoxColumn1.Width = 50;
        // 
        // DataGridViewTextBoxColumn2
        // 
        DataGridViewTextBoxColumn2.HeaderText = "Typ";
        DataGridViewTextBoxColumn2.Name = "DataGridViewTextBoxColumn2";
        DataGridViewTextBoxColumn2.ReadOnly = true;
        DataGridViewTextBoxColumn2.SortMode = DataGridViewColumnSortMode.NotSortable;
        DataGridViewTextBoxColumn2.Width = 150;
        // 
        // DataGridViewTextBoxColumn3
        // 
        DataGridViewTextBoxColumn3.HeaderText = "Nr";
        DataGridViewTextBoxColumn3.Name = "DataGridViewTextBoxColumn3";
        DataGridViewTextBoxColumn3.ReadOnly = true;
        DataGridViewTextBoxColumn3.SortMode = DataGridViewColumnSortMode.NotSortable;
        DataGridViewTextBoxColumn3.Width = 50;
        // 
        // DataGridViewTextBoxColumn4
        // 
        DataGridViewTextBoxColumn4.HeaderText = "neue nr";
        DataGridViewTextBoxColumn4.Name = "DataGridViewTextBoxColumn4";
        DataGridViewTextBoxColumn4.ReadOnly = true;
        DataGridViewTextBoxColumn4.SortMode = DataGridViewColumnSortMode.NotSortable;
        DataGridViewTextBoxColumn4.Width = 50;
        // 
        // frmDoppelteFeldnummern
        // 
        AutoScaleDimensions = new System.Drawing.SizeF(6.0f, 13.0f);
        AutoScaleMode = AutoScaleMode.Font;
        BackColor = System.Drawing.Color.FromArgb(222, 222, 222);
        ClientSize = new System.Drawing.Size(405, 389);
        Controls.Add(btnExportCSV);
        Controls.Add(btnCancel);
        Controls.Add(btnOK);
        Controls.Add(lblText);
        Controls.Add(dgvFields);
        MinimizeBox = false;
        MinimumSize = new System.Drawing.Size(413, 423);
        Name = "frmDoppelteFeldnummern";
        ShowIcon = false;
        ShowInTaskbar = false;
        Text = "*frmDoppelteFeldnummern";
        TopMost = true;
        ((System.ComponentModel.ISupportInitialize)dgvFields).EndInit();
        ResumeLayout(false);
    }

    /// <summary>
    /// Controls are exposed through properties with synchronized setters; for btnOK and
    /// btnExportCSV the setter also moves the Click handler to each newly assigned instance.
    /// </summary>
    internal virtual DataGridView dgvFields
    {
        get
        {
            return _dgvFields;
        }
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
        set
        {
            _dgvFields = value;
        }
    }
    private DataGridView _dgvFields;

    internal virtual DataGridViewTextBoxColumn DataGridViewTextBoxColumn1
    {
        get
        {
            return _DataGridViewTextBoxColumn1;
        }
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
        set
        {
            _DataGridViewTextBoxColumn1 = value;
        }
    }
    private DataGridViewTextBoxColumn _DataGridViewTextBoxColumn1;

    internal virtual DataGridViewTextBoxColumn DataGridViewTextBoxColumn2
    {
        get
        {
            return _DataGridViewTextBoxColumn2;
        }
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
        set
        {
            _DataGridViewTextBoxColumn2 = value;
        }
    }
    private DataGridViewTextBoxColumn _DataGridViewTextBoxColumn2;

    internal virtual DataGridViewTextBoxColumn DataGridViewTextBoxColumn3
    {
        get
        {
            return _DataGridViewTextBoxColumn3;
        }
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
        set
        {
            _DataGridViewTextBoxColumn3 = value;
        }
    }
    private DataGridViewTextBoxColumn _DataGridViewTextBoxColumn3;

    internal virtual DataGridViewTextBoxColumn DataGridViewTextBoxColumn4
    {
        get
        {
            return _DataGridViewTextBoxColumn4;
        }
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
        set
        {
            _DataGridViewTextBoxColumn4 = value;
        }
    }
    private DataGridViewTextBoxColumn _DataGridViewTextBoxColumn4;

    internal virtual Label lblText
    {
        get
        {
            return _lblText;
        }
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
        set
        {
            _lblText = value;
        }
    }
    private Label _lblText;

    internal virtual Button btnCancel
    {
        get
        {
            return _btnCancel;
        }
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
        set
        {
            _btnCancel = value;
        }
    }
    private Button _btnCancel;

    internal virtual Button btnOK
    {
        get
        {
            return _btnOK;
        }

        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
        set
        {
            // Unsubscribing the old button before the swap keeps a replaced button from still
            // calling RenumberFields; since InitializeComponent assigns through this property, the
            // handler is attached as soon as the form is built.
            EventHandler EventHandler = btnOK_Click;
            if (_btnOK != null)
            {
                _btnOK.Click -= EventHandler;
            }

            _btnOK = value;
            if (_btnOK != null)
            {
                _btnOK.Click += EventHandler;
            }
        }
    }
    private Button _btnOK;

    internal virtual Button btnExportCSV
    {
        get
        {
            return _btnExportCSV;
        }

        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
        set
        {
            // Same rewiring as for btnOK, so only the current export button triggers
            // ExportListCSV.
            EventHandler EventHandler = btnExportCSV_Click;
            if (_btnExportCSV != null)
            {
                _btnExportCSV.Click -= EventHandler;
            }

            _btnExportCSV = value;
            if (_btnExportCSV != null)
            {
                _btnExportCSV.Click += EventHandler;
            }
        }
    }
    private Button _btnExportCSV;

    internal virtual DataGridViewTextBoxColumn colPicNr
    {
        get
        {
            return _colPicNr;
        }
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
        set
        {
            _colPicNr = value;
        }
    }
    private DataGridViewTextBoxColumn _colPicNr;

    internal virtual DataGridViewTextBoxColumn colFieldType
    {
        get
        {
            return _colFieldType;
        }
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
        set
        {
            _colFieldType = value;
        }
    }
    private DataGridViewTextBoxColumn _colFieldType;

    internal virtual DataGridViewTextBoxColumn colCurrentFieldNr
    {
        get
        {
            return _colCurrentFieldNr;
        }
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
        set
        {
            _colCurrentFieldNr = value;
        }
    }
    private DataGridViewTextBoxColumn _colCurrentFieldNr;

    internal virtual DataGridViewTextBoxColumn colNewFieldNr
    {
        get
        {
            return _colNewFieldNr;
        }
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
        set
        {
            _colNewFieldNr = value;
        }
    }
    private DataGridViewTextBoxColumn _colNewFieldNr;
    /// <summary>
    /// The caller's list; its entries are changed in place on OK, and the reference is cleared in
    /// FormClosing.
    /// </summary>
    private List<Feld> _fieldList;

    public frmDoppelteFeldnummern() : base()
    {
        // Both events fire only once the form is shown or closed, so subscribing before
        // InitializeComponent is enough.
        FormClosing += frmDoppelteFeldnummern_FormClosing;
        Load += frmDoppelteFeldnummern_Load;
        InitializeComponent();
    }

    /// <summary>
    /// Must be set before the form is shown, because Load reads it once to fill the grid; after the
    /// form has closed it returns null.
    /// </summary>
    public List<Feld> FieldList
    {
        get
        {
            return _fieldList;
        }

        set
        {
            _fieldList = value;
        }
    }

    private void frmDoppelteFeldnummern_FormClosing(object sender, FormClosingEventArgs e)
    {
        GlobalFile.SaveFormState(this, "");
        // Mono closes the dialog as soon as the OK button sets its DialogResult, before the button's
        // Click handler runs; the new numbers are stored here as well (storing them twice is harmless).
        if (DialogResult == DialogResult.OK)
            RenumberFields();
        // After this, FieldList reads null; the renumbered Feld objects stay reachable only
        // through the caller's own reference to the list.
        _fieldList = null;
    }

    private void frmDoppelteFeldnummern_Load(object sender, EventArgs e)
    {
        // Form state is restored first, then every caption, including the text of each direct
        // child control, is passed through GetString as a lookup key.
        GlobalFile.LoadFormState(this, "");

        // Festlegung der Sprachen
        Text = GlobalFile.Language.GetString(Text);
        foreach (Control ctlObj in Controls)
            ctlObj.Text = GlobalFile.Language.GetString(ctlObj.Text);

        // Column headers are not child controls, so they need their own loop; the CSV header row
        // later uses these translated texts.
        foreach (DataGridViewColumn DGVcolumn in dgvFields.Columns)
            DGVcolumn.HeaderText = GlobalFile.Language.GetString(DGVcolumn.HeaderText);

        // Liste füllen
        initFieldList();
    }

    private void initFieldList()
    {
        try
        {
            // A null or empty list leaves the grid empty; any exception below is swallowed, so a
            // failure shows no message.
            if (_fieldList is object && _fieldList.Count > 0)
            {
                int laufendesBild = -1;
                List<int> usedFieldNumbers = null;
                int tmpNr = 0;
                int st_colPicNr = dgvFields.Columns["colPicNr"].Index;
                int st_colFieldType = dgvFields.Columns["colFieldType"].Index;
                int st_colCurrentFieldNr = dgvFields.Columns["colCurrentFieldNr"].Index;
                int st_colNewFieldNr = dgvFields.Columns["colNewFieldNr"].Index;

                // One grid row per list entry, so row i always describes _fieldList[i].
                dgvFields.RowCount = _fieldList.Count;

                for (int i = 0, loopTo = _fieldList.Count - 1; i <= loopTo; i++)
                {
                    // The used-number set is fetched again only when BildNr changes between
                    // neighbouring entries, so entries of one picture must be adjacent to share
                    // one set.
                    if (laufendesBild != _fieldList[i].BildNr)
                    {
                        laufendesBild = _fieldList[i].BildNr;
                        usedFieldNumbers = GetUsedFieldNumbers(_fieldList[i].BildNr);
                        if (usedFieldNumbers is null)
                            usedFieldNumbers = new List<int>();
                    }
                    tmpNr = GetFirstFreeFieldNr(ref usedFieldNumbers);
                    // Adding the proposed number keeps the next field on the same picture from
                    // getting it: with 0, 1 and 3 in use, the first field gets 2, the next 4.
                    usedFieldNumbers.Add(tmpNr);
                    dgvFields[st_colPicNr, i].Value = _fieldList[i].BildNr;
                    dgvFields[st_colFieldType, i].Value = _fieldList[i].Feldtyp;
                    dgvFields[st_colCurrentFieldNr, i].Value = _fieldList[i].FeldNummer;
                    dgvFields[st_colNewFieldNr, i].Value = tmpNr;
                }
            }
        }
        catch
        {
        }
    }

    /// <summary>
    /// Collects the distinct FeldNummer values of picture picNr from the project's fieldProperties;
    /// on an exception the numbers found so far are returned.
    /// </summary>
    private List<int> GetUsedFieldNumbers(int picNr)
    {
        List<int> returnList = null;
        try
        {
            returnList = new List<int>();
            foreach (var oField in GlobalFile.glbProject.fieldProperties)
            {
                if (oField.BildNr == picNr)
                {
                    if (!returnList.Contains(oField.FeldNummer))
                    {
                        returnList.Add(oField.FeldNummer);
                    }
                }
                else if (oField.BildNr > picNr)
                {
                    // Stopping at the first larger BildNr relies on fieldProperties being ordered
                    // by picture number; later entries for picNr would not be counted.
                    break;
                }
            }
        }
        catch
        {
        }

        return returnList;
    }

    /// <summary>
    /// Returns the smallest number from 0 upward that is not in the list; a null or empty list
    /// gives 0. Example: {0,1,2} gives 3, {1,2} gives 0. The list is only read, never replaced. If
    /// the count overflowed, the exception is swallowed and int.MaxValue is returned.
    /// </summary>
    private int GetFirstFreeFieldNr(ref List<int> usedFieldNumbers)
    {
        int returnNr = 0;
        try
        {
            if (usedFieldNumbers is object && usedFieldNumbers.Count > 0)
            {
                while (usedFieldNumbers.Contains(returnNr))
                    returnNr = checked(returnNr + 1);
            }
        }
        catch
        {
        }

        return returnNr;
    }

    /// <summary>
    /// Copies each row's proposed number into the list entry with the same index; nothing is
    /// written unless grid and list have the same length.
    /// </summary>
    private void RenumberFields()
    {
        try
        {
            // Erst nur NEUE Nummern speichern
            if (_fieldList is object && _fieldList.Count > 0 && dgvFields.RowCount == _fieldList.Count)
            {
                int st_colNewFieldNr = dgvFields.Columns["colNewFieldNr"].Index;
                // The cells hold the int values set in initFieldList; ToInteger turns the stored
                // object back into a number.
                for (int i = 0, loopTo = _fieldList.Count - 1; i <= loopTo; i++)
                    _fieldList[i].f =  Microsoft.VisualBasic.CompilerServices.Conversions.ToInteger(dgvFields[st_colNewFieldNr, i].Value);
            }
        }
        catch
        {
        }
    }

    private void ExportListCSV()
    {
        SaveFileDialog SaveFileDialog1 = null;
        StreamWriter streamWriter = null;
        string dateiName = null;
        try
        {
            SaveFileDialog1 = new SaveFileDialog();
            SaveFileDialog1.Filter = "*.csv|*.csv";
            // The default name carries the current time down to the second, so repeated exports do
            // not suggest the same file.
            SaveFileDialog1.FileName = "fieldnumbers_" + DateAndTime.Now.ToString("yyyy_MM_dd_HH_mm_ss");
            if (SaveFileDialog1.ShowDialog() == DialogResult.OK)
            {
                dateiName = SaveFileDialog1.FileName;

                // The false argument replaces an existing file instead of appending to it.
                streamWriter = new StreamWriter(dateiName, false, System.Text.Encoding.UTF8);
                streamWriter.WriteLine(dgvFields.Columns["colPicNr"].HeaderText + ";" + dgvFields.Columns["colFieldType"].HeaderText + ";" + dgvFields.Columns["colCurrentFieldNr"].HeaderText + ";" + dgvFields.Columns["colNewFieldNr"].HeaderText);
                // Cells are read by position 0 to 3, which matches the order the columns were
                // added in InitializeComponent.
                for (int j = 0, loopTo = dgvFields.RowCount - 1; j <= loopTo; j++)
                    streamWriter.WriteLine(dgvFields[0, j].Value + ";" + dgvFields[1, j].Value + ";" + dgvFields[2, j].Value + ";" + dgvFields[3, j].Value);
            }
        }
        catch (Exception ex)
        {
            // Dialog and write errors are shown to the user instead of propagating; the finally
            // still releases the writer and the dialog.
            MessageBox.Show(this, ex.Message, Text, MessageBoxButtons.OK, MessageBoxIcon.Error);
        }
        finally
        {
            dateiName = null;
            // Close flushes the buffered lines to the file; the dialog is disposed whether or not
            // the user saved.
            if (streamWriter is object)
            {
                // alle Puffer schreiben (Dateiende
                streamWriter.Close();
                streamWriter.Dispose();
                streamWriter = null;
            }

            if (SaveFileDialog1 is object)
            {
                SaveFileDialog1.Dispose();
                SaveFileDialog1 = null;
            }
        }
    }

    private void btnExportCSV_Click(object sender, EventArgs e)
    {
        ExportListCSV();
    }

    private void btnOK_Click(object sender, EventArgs e)
    {
        // The designer gives this button DialogResult.OK, so the form closes after this handler,
        // and FormClosing stores the numbers again.
        RenumberFields();
    }
}
