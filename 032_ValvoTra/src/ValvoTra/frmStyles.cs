/*
 * Shows the field styles stored as files in GlobalFile.StyleDirectory and lets the user preview,
 * add, delete and pick a default one. The constructor loads one CALLAROFieldStyle per file into
 * _lstStyles, which is bound to dgvStyles. Selecting a row builds a preview by moving that style's
 * field controls into picPreview over a checkered background. Adding and deleting only change the
 * in-memory list, and OK writes it back by first deleting files that no list entry claims and then
 * saving styles. Setting a default copies a file at once, and the mode sets the title and hides
 * the editing buttons in loadStyle mode.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Diagnostics;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.IO;
using System.Windows.Forms;
using Microsoft.VisualBasic;

namespace ValvoTra;

public class frmStyles : Form
{
    private IContainer components;
    internal Button btnDeleteStyle;
    internal SplitContainer splitContainer;
    internal GroupBox grpStyles;
    internal Button btnAddStyle;
    internal GroupBox grpPreview;
    internal Button btnCancel;
    internal Button btnOK;
    internal DataGridView dgvStyles;
    internal DoubleBufferedPanel pnlPreview;
    internal PictureBox picPreview;
    internal Button btnDefault;

    /// <summary>
    /// Vertical gap in pixels between one preview row's field and the next row.
    /// </summary>
    private const int PREVIEW_SPACE = 20;
    /// <summary>
    /// Working list bound to dgvStyles; row indexes in the grid are used directly as indexes into
    /// this list, so both must stay in the same order.
    /// </summary>
    private List<CALLAROFieldStyle> _lstStyles;
    private StyleDialogMode _mode;
    /// <summary>
    /// Set whenever a preview is built, so after the dialog closes it holds the style last shown,
    /// not necessarily the one confirmed.
    /// </summary>
    private CALLAROFieldStyle _selectedFieldStyle;
    private string _styleDirectory;
    /// <summary>
    /// Row index whose preview is currently shown; -1 means none, which forces the next
    /// ShowStylePreview call to redraw.
    /// </summary>
    private int _lastSelectedIndex;
    /// <summary>
    /// Owned by this form and disposed each time a new background is created.
    /// </summary>
    private Bitmap _previewBackground;

    public CALLAROFieldStyle selectedFieldStyle => _selectedFieldStyle;

    /// <summary>
    /// Styles are loaded here, before Load runs, so the grid already has rows and a current cell
    /// when the dialog text is translated and resized.
    /// </summary>
    public frmStyles(StyleDialogMode mode)
    {
        FormClosing += frmStyles_FormClosing;
        HelpRequested += frmStyles_HelpRequested;
        Load += frmStyles_Load;
        InitializeComponent();
        _mode = mode;
        _styleDirectory = GlobalFile.StyleDirectory;
        // Starting at -1 lets the first row selected in loadStyles draw its preview, since row 0
        // differs from -1.
        _lastSelectedIndex = -1;
        loadStyles(_styleDirectory);
    }

    [DebuggerNonUserCode]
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

    /// <summary>
    /// Designer layout. The "*"-prefixed texts are language keys swapped for translated text in
    /// frmStyles_Load; btnOK and btnCancel carry DialogResult values, so either one closes the
    /// dialog after its click handler runs.
    /// </summary>
    [DebuggerStepThrough]
    private void InitializeComponent()
    {
        btnDeleteStyle = new Button();
        splitContainer = new SplitContainer();
        grpStyles = new GroupBox();
        btnDefault = new Button();
        dgvStyles = new DataGridView();
        btnAddStyle = new Button();
        grpPreview = new GroupBox();
        pnlPreview = new DoubleBufferedPanel();
        picPreview = new PictureBox();
        btnCancel = new Button();
        btnOK = new Button();
        splitContainer.Panel1.SuspendLayout();
        splitContainer.Panel2.SuspendLayout();
        splitContainer.SuspendLayout();
        grpStyles.SuspendLayout();
        ((ISupportInitialize)dgvStyles).BeginInit();
        grpPreview.SuspendLayout();
        pnlPreview.SuspendLayout();
        ((ISupportInitialize)picPreview).BeginInit();
        SuspendLayout();

        btnDeleteStyle.Anchor = AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right;
        btnDeleteStyle.Enabled = false;
        btnDeleteStyle.Location = new Point(6, 308);
        btnDeleteStyle.Name = "btnDeleteStyle";
        btnDeleteStyle.Size = new Size(127, 21);
        btnDeleteStyle.TabIndex = 5;
        btnDeleteStyle.Text = "*frmStyles_btnDeleteStyle";
        btnDeleteStyle.UseVisualStyleBackColor = true;
        btnDeleteStyle.Click += btnDeleteStyle_Click;

        splitContainer.Anchor = AnchorStyles.Top | AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right;
        splitContainer.Location = new Point(8, 8);
        splitContainer.Name = "splitContainer";
        splitContainer.Panel1.Controls.Add(grpStyles);
        splitContainer.Panel2.AutoScroll = true;
        splitContainer.Panel2.Controls.Add(grpPreview);
        splitContainer.Size = new Size(418, 358);
        splitContainer.SplitterDistance = 139;
        splitContainer.TabIndex = 2;

        grpStyles.Anchor = AnchorStyles.Top | AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right;
        grpStyles.Controls.Add(btnDefault);
        grpStyles.Controls.Add(dgvStyles);
        grpStyles.Controls.Add(btnDeleteStyle);
        grpStyles.Controls.Add(btnAddStyle);
        grpStyles.Location = new Point(0, 0);
        grpStyles.Name = "grpStyles";
        grpStyles.Size = new Size(139, 355);
        grpStyles.TabIndex = 0;
        grpStyles.TabStop = false;
        grpStyles.Text = "*frmStyles_grpStyles";

        btnDefault.Anchor = AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right;
        btnDefault.Enabled = false;
        btnDefault.Location = new Point(6, 328);
        btnDefault.Name = "btnDefault";
        btnDefault.Size = new Size(127, 21);
        btnDefault.TabIndex = 18;
        btnDefault.Text = "*frmStyles_btnSetStyleAsDefault";
        btnDefault.UseVisualStyleBackColor = true;
        btnDefault.Click += btnDefault_Click;

        dgvStyles.AllowUserToAddRows = false;
        dgvStyles.AllowUserToDeleteRows = false;
        dgvStyles.AllowUserToResizeColumns = false;
        dgvStyles.AllowUserToResizeRows = false;
        dgvStyles.Anchor = AnchorStyles.Top | AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right;
        dgvStyles.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill;
        dgvStyles.CellBorderStyle = DataGridViewCellBorderStyle.None;
        dgvStyles.ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.AutoSize;
        dgvStyles.ColumnHeadersVisible = false;
        dgvStyles.Location = new Point(6, 19);
        dgvStyles.MultiSelect = false;
        dgvStyles.Name = "dgvStyles";
        dgvStyles.RowHeadersVisible = false;
        dgvStyles.RowTemplate.Height = 18;
        dgvStyles.Size = new Size(127, 263);
        dgvStyles.TabIndex = 0;
        dgvStyles.CurrentCellChanged += dgvStyles_CurrentCellChanged;
        dgvStyles.MouseEnter += dgvStyles_MouseEnter;

        btnAddStyle.Anchor = AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right;
        btnAddStyle.Location = new Point(6, 288);
        btnAddStyle.Name = "btnAddStyle";
        btnAddStyle.Size = new Size(127, 21);
        btnAddStyle.TabIndex = 4;
        btnAddStyle.Text = "*frmStyles_btnNewStyle";
        btnAddStyle.UseVisualStyleBackColor = true;
        btnAddStyle.Click += btnAddStyle_Click;

        grpPreview.Anchor = AnchorStyles.Top | AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right;
        grpPreview.Controls.Add(pnlPreview);
        grpPreview.Location = new Point(3, 0);
        grpPreview.Name = "grpPreview";
        grpPreview.Size = new Size(268, 355);
        grpPreview.TabIndex = 0;
        grpPreview.TabStop = false;
        grpPreview.Text = "*frmStyles_grpPreview";

        pnlPreview.Anchor = AnchorStyles.Top | AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right;
        pnlPreview.AutoScroll = true;
        pnlPreview.Controls.Add(picPreview);
        pnlPreview.Location = new Point(6, 19);
        pnlPreview.Name = "pnlPreview";
        pnlPreview.Size = new Size(256, 330);
        pnlPreview.TabIndex = 1;
        pnlPreview.MouseEnter += pnlPreview_MouseEnter;

        picPreview.Location = new Point(3, 3);
        picPreview.Name = "picPreview";
        picPreview.Size = new Size(250, 231);
        picPreview.SizeMode = PictureBoxSizeMode.AutoSize;
        picPreview.TabIndex = 0;
        picPreview.TabStop = false;
        picPreview.MouseEnter += picPreview_MouseEnter;

        btnCancel.Anchor = AnchorStyles.Bottom | AnchorStyles.Right;
        btnCancel.DialogResult = DialogResult.Cancel;
        btnCancel.Image = My.Resources.Resources.btnCancel_24;
        btnCancel.Location = new Point(314, 372);
        btnCancel.Name = "btnCancel";
        btnCancel.Size = new Size(108, 29);
        btnCancel.TabIndex = 17;
        btnCancel.Text = "*btnCancel";
        btnCancel.TextAlign = ContentAlignment.MiddleRight;
        btnCancel.TextImageRelation = TextImageRelation.ImageBeforeText;
        btnCancel.UseVisualStyleBackColor = true;

        btnOK.Anchor = AnchorStyles.Bottom | AnchorStyles.Right;
        btnOK.DialogResult = DialogResult.OK;
        btnOK.Image = My.Resources.Resources.btnOK_24;
        btnOK.Location = new Point(200, 372);
        btnOK.Name = "btnOK";
        btnOK.Size = new Size(108, 29);
        btnOK.TabIndex = 16;
        btnOK.Text = "*btnOK";
        btnOK.TextAlign = ContentAlignment.MiddleRight;
        btnOK.TextImageRelation = TextImageRelation.ImageBeforeText;
        btnOK.UseVisualStyleBackColor = true;
        btnOK.Click += btnOK_Click;

        AutoScaleDimensions = new SizeF(6f, 13f);
        AutoScaleMode = AutoScaleMode.Font;
        BackColor = Color.FromArgb(222, 222, 222);
        CancelButton = btnCancel;
        ClientSize = new Size(434, 405);
        Controls.Add(btnCancel);
        Controls.Add(btnOK);
        Controls.Add(splitContainer);
        MinimumSize = new Size(400, 350);
        Name = "frmStyles";
        ShowIcon = false;
        ShowInTaskbar = false;
        Text = "*frmStyles";
        splitContainer.Panel1.ResumeLayout(false);
        splitContainer.Panel2.ResumeLayout(false);
        splitContainer.ResumeLayout(false);
        grpStyles.ResumeLayout(false);
        ((ISupportInitialize)dgvStyles).EndInit();
        grpPreview.ResumeLayout(false);
        pnlPreview.ResumeLayout(false);
        pnlPreview.PerformLayout();
        ((ISupportInitialize)picPreview).EndInit();
        ResumeLayout(false);
    }

    private void frmStyles_FormClosing(object sender, FormClosingEventArgs e)
    {
        // Stores the window state under an empty key, the same key frmStyles_Load restores from.
        GlobalFile.SaveFormState(this, "");
    }

    private void frmStyles_HelpRequested(object sender, HelpEventArgs hlpevent)
    {
        GlobalFile.CallHelp(this, 2650);
    }

    private void frmStyles_Load(object sender, EventArgs e)
    {
        GlobalFile.LoadFormState(this, "");
        // The title comes from a mode-specific key; any other mode translates the designer title
        // key.
        if (_mode == StyleDialogMode.loadStyle)
            Text = GlobalFile.Language.GetString("*frmStyles_load");
        else if (_mode == StyleDialogMode.saveStyle)
            Text = GlobalFile.Language.GetString("*frmStyles_save");
        else
            Text = GlobalFile.Language.GetString(Text);

        // Walks four levels of child controls because the style buttons sit at the fourth: form,
        // splitContainer, its Panel1, grpStyles, buttons.
        foreach (Control item in Controls)
        {
            item.Text = GlobalFile.Language.GetString(item.Text);
            foreach (Control item2 in item.Controls)
            {
                item2.Text = GlobalFile.Language.GetString(item2.Text);
                foreach (Control item3 in item2.Controls)
                {
                    item3.Text = GlobalFile.Language.GetString(item3.Text);
                    foreach (Control item4 in item3.Controls)
                        item4.Text = GlobalFile.Language.GetString(item4.Text);
                }
            }
        }

        // In load mode the grid is stretched down to the bottom edge of the hidden default button,
        // taking the space the three editing buttons used.
        if (_mode == StyleDialogMode.loadStyle)
        {
            dgvStyles.Height = btnDefault.Bottom - dgvStyles.Top;
            btnAddStyle.Visible = false;
            btnDeleteStyle.Visible = false;
            btnDefault.Visible = false;
        }
    }

    private void btnAddStyle_Click(object sender, EventArgs e)
    {
        try
        {
            if (_lstStyles == null)
                _lstStyles = new List<CALLAROFieldStyle>();

            // The grid is unbound while the list is changed and sorted, then rebound, so it picks
            // up the new count and order.
            dgvStyles.DataSource = null;
            string newStyleName = getNewStyleName();
            _lstStyles.Add(new CALLAROFieldStyle(_styleDirectory, newStyleName));
            // Sorting moves the new style away from the end, so its row has to be searched for by
            // name afterwards.
            _lstStyles.Sort(new CALLAROFieldStyleComparer());

            int newStyleRow = 0;
            int lastStyle = _lstStyles.Count - 1;
            for (int i = newStyleRow; i <= lastStyle; i++)
            {
                // This is a case-insensitive match on Name. If nothing matches, newStyleRow stays 0 and
                // the first row is selected.
                if (_lstStyles[i] != null && string.Compare(_lstStyles[i].Name, newStyleName, true) == 0)
                {
                    newStyleRow = i;
                    break;
                }
            }

            dgvStyles.DataSource = _lstStyles;
            // Resetting _lastSelectedIndex makes the preview redraw for the new style, even when
            // it takes the row index that was shown before.
            _lastSelectedIndex = -1;
            // Setting CurrentCell raises CurrentCellChanged, which already calls ShowStylePreview;
            // the explicit call after it finds the index unchanged and does nothing more.
            dgvStyles.CurrentCell = dgvStyles[0, newStyleRow];
            ShowStylePreview();
            btnDeleteStyle.Enabled = true;
        }
        catch (Exception ex)
        {
            GlobalFile.WriteToErrorLog(ex.ToString());
        }
    }

    private void btnOK_Click(object sender, EventArgs e)
    {
        // Files are deleted before saving so that styles removed in this session lose their files
        // while those still in the list are kept, then written by saveStyles; Cancel skips both,
        // leaving the directory as it was.
        deleteStyleFiles();
        saveStyles();
    }

    private void btnDeleteStyle_Click(object sender, EventArgs e)
    {
        deleteStyle();
        // With no rows left, the panel's child controls, picPreview included, are removed and the
        // scroll position reset so no old preview stays visible.
        if (dgvStyles.RowCount == 0 && pnlPreview.Controls.Count > 0)
        {
            DoubleBufferedPanel doubleBufferedPanel = pnlPreview;
            doubleBufferedPanel.SuspendLayout();
            doubleBufferedPanel.Controls.Clear();
            doubleBufferedPanel.VerticalScroll.Value = 0;
            doubleBufferedPanel.ResumeLayout();
        }
    }

    private void btnDefault_Click(object sender, EventArgs e)
    {
        setStyleAsDefault();
    }

    private void pnlPreview_MouseEnter(object sender, EventArgs e)
    {
        // Focusing on mouse entry lets the mouse wheel scroll the control under the pointer
        // without a click first.
        pnlPreview.Focus();
    }

    private void picPreview_MouseEnter(object sender, EventArgs e)
    {
        pnlPreview.Focus();
    }

    private void dgvStyles_MouseEnter(object sender, EventArgs e)
    {
        dgvStyles.Focus();
    }

    private void dgvStyles_CurrentCellChanged(object sender, EventArgs e)
    {
        ShowStylePreview();
        // The default button is enabled only while a row is current.
        btnDefault.Enabled = dgvStyles.CurrentCell != null;
    }

    private void ShowStylePreview()
    {
        int previewTop = 0;
        int previewRight = 0;
        CALLAROFieldStyle callaRoFieldStyle = null;
        Label label = null;
        try
        {
            // Rebuilding happens only when the row index differs from _lastSelectedIndex; callers
            // reset that field to -1 when the same index now holds another style.
            if (dgvStyles.CurrentCell is { } && dgvStyles.CurrentCell.RowIndex != _lastSelectedIndex)
            {
                _lastSelectedIndex = dgvStyles.CurrentCell.RowIndex;
                if (_lstStyles != null && _lstStyles.Count > _lastSelectedIndex)
                {
                    callaRoFieldStyle = _lstStyles[_lastSelectedIndex];
                    _selectedFieldStyle = callaRoFieldStyle;
                    // A style with no fields updates _selectedFieldStyle but leaves the previous
                    // preview in place.
                    if (callaRoFieldStyle.Fieldlist != null && callaRoFieldStyle.Fieldlist.Count > 0)
                    {
                        // The change flag is saved here and restored after the fields are placed,
                        // so building the preview leaves it as it was.
                        bool savedChangeFlag = GlobalFile.ChangeFlag();
                        pnlPreview.SuspendLayout();
                        // Clearing picPreview detaches the previous style's field controls before
                        // this style's own field controls are added.
                        picPreview.Controls.Clear();
                        pnlPreview.VerticalScroll.Value = 0;
                        int lastField = callaRoFieldStyle.Fieldlist.Count - 1;
                        for (int i = 0; i <= lastField; i++)
                        {
                            // Each row is a caption label at x = 0 with the field control to its
                            // right at the label's width. With field heights 30 and 40, the rows
                            // start at y = 0 and y = 50, and previewTop ends at 110.
                            label = new Label
                            {
                                Left = 0,
                                Top = previewTop
                            };
                            label.Text = callaRoFieldStyle.Fieldlist[i].ToString();
                            picPreview.Controls.Add(label);
                            picPreview.Controls.Add(callaRoFieldStyle.Fieldlist[i]);
                            picPreview.Controls[picPreview.Controls.Count - 1].Left = label.Width;
                            picPreview.Controls[picPreview.Controls.Count - 1].Top = previewTop;
                            if (picPreview.Controls[picPreview.Controls.Count - 1].Right > previewRight)
                                previewRight = picPreview.Controls[picPreview.Controls.Count - 1].Right;

                            previewTop += picPreview.Controls[picPreview.Controls.Count - 1].Height + PREVIEW_SPACE;
                        }

                        // The background reaches 50 pixels past the rightmost field edge and the
                        // last field's bottom, so rightmost edge 180 and last bottom 90 give 230 ×
                        // 140.
                        int bottom = picPreview.Controls[picPreview.Controls.Count - 1].Bottom;
                        checked { createPreviewBackground(previewRight + 50, bottom + 50); }
                        GlobalFile.SetChangeFlag(savedChangeFlag);
                        pnlPreview.ResumeLayout();
                    }
                }
            }
        }
        catch (Exception ex)
        {
            GlobalFile.WriteToErrorLog(ex.ToString());
        }
    }

    /// <summary>
    /// Every file in the directory becomes a style, with no filter by extension. If there are no
    /// files, _lstStyles and the grid binding stay as they were.
    /// </summary>
    private void loadStyles(string path)
    {
        string[] files = null;
        try
        {
            if (path is { } && !string.Equals(path, string.Empty) && Directory.Exists(path))
            {
                files = Directory.GetFiles(path);
                if (files is { } && files.Length > 0)
                {
                    _lstStyles = new List<CALLAROFieldStyle>();
                    int lastFile = files.Length - 1;
                    for (int i = 0; i <= lastFile; i++)
                        _lstStyles.Add(new CALLAROFieldStyle(files[i]));

                    dgvStyles.DataSource = _lstStyles;
                }
            }

            // Selecting the first cell raises CurrentCellChanged, which draws the first style's
            // preview.
            if (dgvStyles.ColumnCount > 0)
                dgvStyles.CurrentCell = dgvStyles[0, 0];

            btnDeleteStyle.Enabled = dgvStyles.RowCount > 0;
        }
        catch (Exception ex)
        {
            GlobalFile.WriteToErrorLog(ex.ToString());
        }
    }

    /// <summary>
    /// Tries the translated prefix with the numbers 1, 2, 3 and so on, rescanning the whole list
    /// after each case-insensitive hit. With "X 1" and "X 2" taken, it returns "X 3". On an
    /// exception the last candidate is still returned.
    /// </summary>
    private string getNewStyleName()
    {
        string text = null;
        bool nameTaken = false;
        int styleNumber = 0;
        try
        {
            checked { styleNumber = 1; }
            text = GlobalFile.Language.GetString("*newFieldStyle") + " " + styleNumber;
            if (_lstStyles is { } && _lstStyles.Count > 0)
            {
                nameTaken = true;
                while (nameTaken)
                {
                    nameTaken = false;
                    int lastStyle = _lstStyles.Count - 1;
                    for (int i = 0; i <= lastStyle; i++)
                    {
                        if (string.Compare(_lstStyles[i].ToString(), text, true) == 0)
                        {
                            checked { styleNumber++; }
                            text = GlobalFile.Language.GetString("*newFieldStyle") + " " + styleNumber;
                            nameTaken = true;
                            break;
                        }
                    }
                }
            }
        }
        catch (Exception ex)
        {
            GlobalFile.WriteToErrorLog(ex.ToString());
        }

        return text;
    }

    private void setStyleAsDefault()
    {
        string defaultPath = null;
        string styleName = null;
        try
        {
            // Works only on the current row, and the same index is used to pick the style from
            // _lstStyles.
            if (dgvStyles.RowCount > 0 && dgvStyles.CurrentCell is { } && dgvStyles.CurrentCell.RowIndex >= 0)
            {
                int rowIndex = dgvStyles.CurrentCell.RowIndex;
                if (_lstStyles is { } && _lstStyles.Count > rowIndex && _lstStyles[rowIndex] is { })
                {
                    styleName = _lstStyles[rowIndex].Name;
                    // The confirmation text replaces the placeholder XXX with the style name.
                    var msgBoxResult = Interaction.MsgBox(
                        GlobalFile.Language.GetString("*ReallySetAsDefault").Replace("XXX", styleName),
                        MsgBoxStyle.YesNo);

                    if (msgBoxResult == MsgBoxResult.Yes)
                    {
                        // Unlike adding or deleting, this writes to disk at once, copying the
                        // style to Felder.default under GlobalFile.SysPath and then reloading the
                        // field defaults.
                        defaultPath = Path.Combine(GlobalFile.SysPath, "Felder.default");
                        _lstStyles[rowIndex].copyTo(defaultPath, true);
                        GlobalFile.loadFieldDefaults();
                    }
                }
            }
        }
        catch (Exception ex)
        {
            GlobalFile.WriteToErrorLog(ex.ToString());
        }
    }

    /// <summary>
    /// Removes the style from the list only; its file is deleted later by deleteStyleFiles when OK
    /// is pressed.
    /// </summary>
    private void deleteStyle()
    {
        string text = null;
        try
        {
            if (dgvStyles.RowCount > 0 && dgvStyles.CurrentCell is { } && dgvStyles.CurrentCell.RowIndex >= 0)
            {
                int rowIndex = dgvStyles.CurrentCell.RowIndex;
                if (_lstStyles is { } && _lstStyles.Count > rowIndex)
                {
                    if (_lstStyles[rowIndex] is { })
                        text = _lstStyles[rowIndex].Name;

                    var msgBoxResult = Interaction.MsgBox(GlobalFile.Language.GetString("*ReallyDeleteFieldStyle").Replace("XXX", text),
                        MsgBoxStyle.YesNo | MsgBoxStyle.Question);

                    if (msgBoxResult == MsgBoxResult.Yes)
                    {
                        dgvStyles.DataSource = null;
                        _lstStyles.RemoveAt(rowIndex);
                        dgvStyles.DataSource = _lstStyles;
                        // After removal the following style moves up into the same index, so that
                        // index is selected and _lastSelectedIndex reset to force a redraw. If the
                        // last row was removed, the new last row is selected instead. Deleting
                        // index 0 of 3 reselects 0; deleting index 2 of 3 selects 1.
                        if (rowIndex < dgvStyles.RowCount)
                        {
                            checked { dgvStyles.CurrentCell = dgvStyles[0, rowIndex]; }
                            _lastSelectedIndex = -1;
                        }
                        else if (dgvStyles.RowCount > 0)
                        {
                            checked { dgvStyles.CurrentCell = dgvStyles[0, dgvStyles.RowCount - 1]; }
                        }
                    }
                }
            }

            // Redraws for the new current row; with no rows left, CurrentCell is null and nothing
            // is drawn.
            ShowStylePreview();
            btnDeleteStyle.Enabled = dgvStyles.RowCount > 0;
        }
        catch (Exception ex)
        {
            GlobalFile.WriteToErrorLog(ex.ToString());
        }
    }

    /// <summary>
    /// Deletes every file in the style directory whose full path matches no Filename in _lstStyles,
    /// compared case-insensitively. An empty or null list therefore deletes every file there. A
    /// file that fails to delete is logged and the loop continues.
    /// </summary>
    private void deleteStyleFiles()
    {
        string[] files = null;
        CALLAROFieldStyle callaRoFieldStyle = null;
        bool isOrphan = false;
        try
        {
            if (Directory.Exists(_styleDirectory))
            {
                files = Directory.GetFiles(_styleDirectory);
                if (files is { } && files.Length > 0)
                {
                    int lastFile = files.Length - 1;
                    for (int i = 0; i <= lastFile; i++)
                    {
                        isOrphan = true;
                        if (_lstStyles is { } && _lstStyles.Count > 0)
                        {
                            int lastStyle = _lstStyles.Count - 1;
                            for (int j = 0; j <= lastStyle; j++)
                            {
                                if (_lstStyles[j] is { })
                                {
                                    callaRoFieldStyle = _lstStyles[j];
                                    if (string.Compare(callaRoFieldStyle.Filename, files[i], true) == 0)
                                    {
                                        isOrphan = false;
                                        break;
                                    }
                                }
                            }
                        }

                        if (isOrphan)
                        {
                            try
                            {
                                File.Delete(files[i]);
                            }
                            catch (Exception ex)
                            {
                                GlobalFile.WriteToErrorLog(ex.ToString());
                            }
                        }
                    }
                }
            }
        }
        catch (Exception ex2)
        {
            GlobalFile.WriteToErrorLog(ex2.ToString());
        }
    }

    /// <summary>
    /// Nothing is saved and no directory is created when the list is empty. An exception, including
    /// an overflow from a file over int.MaxValue bytes, is logged and skips the remaining styles.
    /// </summary>
    private void saveStyles()
    {
        try
        {
            if (_lstStyles is { } && _lstStyles.Count > 0)
            {
                if (!Directory.Exists(_styleDirectory))
                    Directory.CreateDirectory(_styleDirectory);

                int lastStyle = _lstStyles.Count - 1;
                for (int i = 0; i <= lastStyle; i++)
                {
                    if (_lstStyles[i] is { })
                    {
                        // Existing style files smaller than 12008 bytes are rewritten even when
                        // unchanged. New styles (no file yet) are saved only if Changed.
                        if (_lstStyles[i].Filename.Length > 0 && File.Exists(_lstStyles[i].Filename))
                        {
                            // The stream is opened only to read the length and is closed straight
                            // away.
                            FileStream fileStream = null;
                            fileStream = new FileStream(_lstStyles[i].Filename, FileMode.Open, FileAccess.Read);
                            int fileLength = checked((int)fileStream.Length);
                            fileStream.Close();
                            fileStream = null;
                            if (fileLength < 12008)
                                _lstStyles[i].save();
                        }

                        // A small existing file that is also Changed is saved twice, once above
                        // and once here.
                        if (_lstStyles[i].Changed)
                            _lstStyles[i].save();
                    }
                }
            }
        }
        catch (Exception ex)
        {
            GlobalFile.WriteToErrorLog(ex.ToString());
        }
    }

    /// <summary>
    /// Builds a w × h background filled with the form's grey and a tiled checkerboard under each
    /// Feld child of picPreview; labels get no pattern. If w or h is not positive, the old bitmap
    /// is still disposed but no new image is assigned.
    /// </summary>
    private void createPreviewBackground(int w, int h)
    {
        Graphics graphics = null;
        Bitmap bitmap = null;
        Graphics graphics2 = null;
        TextureBrush textureBrush = null;
        SolidBrush solidBrush = null;
        try
        {
            if (_previewBackground is { })
                _previewBackground.Dispose();

            if (w > 0 && h > 0)
            {
                var color = Color.FromArgb(191, 191, 191);
                solidBrush = new SolidBrush(color);
                // 16 × 16 tile: white top-left and bottom-right quarters, grey elsewhere, so
                // tiling gives 8-pixel squares.
                bitmap = new Bitmap(16, 16);
                graphics2 = Graphics.FromImage(bitmap);
                graphics2.FillRectangle(Brushes.White, 0, 0, 8, 8);
                graphics2.FillRectangle(solidBrush, 0, 8, 8, 8);
                graphics2.FillRectangle(solidBrush, 8, 0, 8, 8);
                graphics2.FillRectangle(Brushes.White, 8, 8, 8, 8);
                textureBrush = new TextureBrush(bitmap, WrapMode.Tile);
                _previewBackground = new Bitmap(w, h, System.Drawing.Imaging.PixelFormat.Format24bppRgb);
                graphics = Graphics.FromImage(_previewBackground);
                graphics.Clear(Color.FromArgb(222, 222, 222));
                if (pnlPreview.Controls.Count > 0)
                {
                    foreach (Control item in picPreview.Controls)
                    {
                        if (item is Feld)
                            graphics.FillRectangle(textureBrush, new Rectangle(item.Left, item.Top, item.Width, item.Height));
                    }
                }

                // picPreview uses AutoSize, so the image size sets the picture box size, and the
                // AutoScroll panel scrolls over it.
                picPreview.Image = _previewBackground;
            }
        }
        catch (Exception ex)
        {
            GlobalFile.WriteToErrorLog(ex.ToString());
        }
        finally
        {
            // The temporary tile bitmap, graphics objects and brushes are released here whether or
            // not drawing succeeded; only _previewBackground outlives the call.
            if (graphics is { })
            {
                graphics.Dispose();
                graphics = null;
            }

            if (bitmap is { })
            {
                bitmap.Dispose();
                bitmap = null;
            }

            if (graphics2 is { })
            {
                graphics2.Dispose();
                graphics2 = null;
            }

            if (textureBrush is { })
            {
                textureBrush.Dispose();
                textureBrush = null;
            }

            if (solidBrush is { })
            {
                solidBrush.Dispose();
                solidBrush = null;
            }
        }
    }
}
