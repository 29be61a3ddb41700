/*
 * Handles the events of a settings form whose grids and controls hold colors, blink images,
 * symbols, texts and fonts. On load it restores the form state and passes each control text
 * through the language lookup. After that, each edit handler changes a cell, column, row or
 * control and sets its Tag: to true to mark the change, or to a Point or row number for symbol and
 * text choices. Color editing has two routes: a click dialog, and the mouse wheel, which reads R,
 * G and B flags that the key handlers keep up to date. SetImage and fitImage build the 64x32
 * symbol preview images, and OK runs SaveStyles before closing.
 */
namespace ValvoTra
{
    using global::System;
    using global::System.Collections;
    using global::System.ComponentModel;
    using global::System.Diagnostics;
    using global::System.Drawing;
    using global::System.IO;
    using global::System.Reflection;
    using global::System.Runtime.CompilerServices;
    using global::System.Windows.Forms;
    using global::ValvoTra.My;
    using global::ValvoTra.My.Resources;
    using Microsoft.VisualBasic;
    using Microsoft.VisualBasic.CompilerServices;

    public partial class frmDarstellungV9 : Form
    {
        private void frmDarstellungV9_FormClosing(object sender, FormClosingEventArgs e)
        {
        }

        /// <summary>
        /// Restores the saved form state, then replaces the caption and control texts with the
        /// result of GlobalFile.Language.GetString, using each current text as the lookup key. The
        /// walk has a fixed depth: three levels below the form, one level inside grpPreview, and
        /// each tab page plus four levels of controls inside it. Controls nested deeper keep their
        /// designer text.
        /// </summary>
        private void frmDarstellungV9_Load(object sender, EventArgs e)
        {
            GlobalFile.LoadFormState(this, "");
            Text = GlobalFile.Language.GetString(Text);
            foreach (Control _Control1 in Controls)
            {
                _Control1.Text = GlobalFile.Language.GetString(_Control1.Text);
                foreach (Control _Control2 in _Control1.Controls)
                {
                    _Control2.Text = GlobalFile.Language.GetString(_Control2.Text);
                    foreach (Control _Control3 in _Control2.Controls)
                        _Control3.Text = GlobalFile.Language.GetString(_Control3.Text);
                }
            }

            foreach (Control _Control4 in grpPreview.Controls)
                _Control4.Text = GlobalFile.Language.GetString(_Control4.Text);
            // Tab pages of tabDarstellung are walked on their own and one level deeper than the
            // form's controls, reaching four levels of controls under each page.
            foreach (TabPage _TabPage in tabDarstellung.TabPages)
            {
                _TabPage.Text = GlobalFile.Language.GetString(_TabPage.Text);
                foreach (Control _Control1 in _TabPage.Controls)
                {
                    _Control1.Text = GlobalFile.Language.GetString(_Control1.Text);
                    foreach (Control _Control2 in _Control1.Controls)
                    {
                        _Control2.Text = GlobalFile.Language.GetString(_Control2.Text);
                        foreach (Control _Control3 in _Control2.Controls)
                        {
                            _Control3.Text = GlobalFile.Language.GetString(_Control3.Text);
                            foreach (Control _Control5 in _Control3.Controls)
                                _Control5.Text = GlobalFile.Language.GetString(_Control5.Text);
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Despite its name, this is wired to a cell mouse event. It copies the clicked cell's back
        /// color into its selection back color, so a selected cell still shows its own color
        /// instead of the selection highlight. Header clicks report -1 for the row or column and
        /// are skipped.
        /// </summary>
        private void DataGridViewCurrentCellChanged(object sender, DataGridViewCellMouseEventArgs e)
        {
            if (sender is DataGridView && e.ColumnIndex >= 0 && e.RowIndex >= 0)
            {
                var _DataGridView = (DataGridView)sender;
                _DataGridView[e.ColumnIndex, e.RowIndex].Style.SelectionBackColor = _DataGridView[e.ColumnIndex, e.RowIndex].Style.BackColor;
            }
        }

        /// <summary>
        /// A left click on a data cell opens a color dialog preset to the cell's current back
        /// color. On OK, both back color and selection back color take the chosen color, so the
        /// cell looks the same selected or not, and Tag is set to true to mark it changed. On
        /// cancel the cell is left as it was. Other mouse buttons and header cells (index -1) do
        /// nothing.
        /// </summary>
        private void SelectColor(object sender, DataGridViewCellMouseEventArgs e)
        {
            if (e.Button == MouseButtons.Left && sender is DataGridView && e.ColumnIndex >= 0 && e.RowIndex >= 0)
            {
                var _DataGridView = (DataGridView)sender;
                var _ColorDialog = new ColorDialog();
                _ColorDialog.Color = _DataGridView[e.ColumnIndex, e.RowIndex].Style.BackColor;
                if (_ColorDialog.ShowDialog() == DialogResult.OK)
                {
                    _DataGridView[e.ColumnIndex, e.RowIndex].Style.BackColor = _ColorDialog.Color;
                    _DataGridView[e.ColumnIndex, e.RowIndex].Style.SelectionBackColor = _ColorDialog.Color;
                    _DataGridView[e.ColumnIndex, e.RowIndex].Tag = true;
                }

                // The dialog is disposed on both the OK and the cancel path.
                _ColorDialog.Dispose();
            }
        }

        /// <summary>
        /// Steps the current cell's color by 5 per wheel event on each channel whose key (R, G or
        /// B) is held: up for a positive Delta, down otherwise. Several channels move together when
        /// several keys are held. The flags are set and cleared by frmDarstellungV9_KeyDown and
        /// frmDarstellungV9_KeyUp.
        /// </summary>
        private void SelectColorMouseWheel(object sender, MouseEventArgs e)
        {
            if (sender is DataGridView)
            {
                var _DataGridView = (DataGridView)sender;
                // CurrentCell is null when the grid has no current cell, and then the wheel does
                // nothing.
                if (_DataGridView.CurrentCell is not null && _DataGridView.CurrentCell.ColumnIndex >= 0 && _DataGridView.CurrentCell.RowIndex >= 0)
                {
                    // If the cell has no back color of its own, Style.BackColor is Color.Empty,
                    // whose components are all 0, so stepping starts from black.
                    int _R = _DataGridView.CurrentCell.Style.BackColor.R;
                    int _G = _DataGridView.CurrentCell.Style.BackColor.G;
                    int _B = _DataGridView.CurrentCell.Style.BackColor.B;
                    if (e.Delta > 0)
                    {
                        if (_Key_R_Pressed)
                            _R += 5;
                        if (_Key_G_Pressed)
                            _G += 5;
                        if (_Key_B_Pressed)
                            _B += 5;
                    }
                    else
                    {
                        if (_Key_R_Pressed)
                            _R -= 5;
                        if (_Key_G_Pressed)
                            _G -= 5;
                        if (_Key_B_Pressed)
                            _B -= 5;
                    }

                    // Each channel is clamped to 0..255 before the color is built, because
                    // Color.FromArgb throws on values outside that range. For example, R 253 plus
                    // 5 gives 258, clamped to 255; G 3 minus 5 gives -2, clamped to 0.
                    if (_R < 0)
                        _R = 0;
                    else if (_R > 255)
                        _R = 255;
                    if (_G < 0)
                        _G = 0;
                    else if (_G > 255)
                        _G = 255;
                    if (_B < 0)
                        _B = 0;
                    else if (_B > 255)
                        _B = 255;
                    // Alpha is forced to 255. The cell is written and marked changed even when no
                    // channel key is held; in that case only the alpha can differ from before.
                    _DataGridView.CurrentCell.Style.BackColor = Color.FromArgb(255, _R, _G, _B);
                    _DataGridView.CurrentCell.Style.SelectionBackColor = Color.FromArgb(255, _R, _G, _B);
                    _DataGridView.CurrentCell.Tag = true;
                }
            }
        }

        /// <summary>
        /// Sets the flag for R, G or B while that key is down and marks the event handled; other
        /// keys pass through untouched. Each event carries one key code, so the else-if chain sets
        /// at most one flag per event, while flags set by earlier events stay set.
        /// </summary>
        private void frmDarstellungV9_KeyDown(object sender, KeyEventArgs e)
        {
            Keys _KeyCode = e.KeyCode;
            if (_KeyCode == Keys.R)
            {
                _Key_R_Pressed = true;
                e.Handled = true;
            }
            else if (_KeyCode == Keys.G)
            {
                _Key_G_Pressed = true;
                e.Handled = true;
            }
            else if (_KeyCode == Keys.B)
            {
                _Key_B_Pressed = true;
                e.Handled = true;
            }
        }

        /// <summary>
        /// Clears the matching flag on release. A flag whose KeyUp never reaches this handler stays
        /// set and keeps that channel active for SelectColorMouseWheel.
        /// </summary>
        private void frmDarstellungV9_KeyUp(object sender, KeyEventArgs e)
        {
            Keys _KeyCode = e.KeyCode;
            if (_KeyCode == Keys.R)
            {
                _Key_R_Pressed = false;
                e.Handled = true;
            }
            else if (_KeyCode == Keys.G)
            {
                _Key_G_Pressed = false;
                e.Handled = true;
            }
            else if (_KeyCode == Keys.B)
            {
                _Key_B_Pressed = false;
                e.Handled = true;
            }
        }

        /// <summary>
        /// Toggles the clicked cell between the two blink images and marks it changed. Value is
        /// compared with _BlinkNoImage by reference, so any other value, including null or a
        /// different image object, switches the cell to _BlinkNoImage.
        /// </summary>
        private void SetBlink(object sender, DataGridViewCellMouseEventArgs e)
        {
            if (sender is DataGridView && e.ColumnIndex >= 0 && e.RowIndex >= 0)
            {
                var _DataGridView = (DataGridView)sender;
                _DataGridView[e.ColumnIndex, e.RowIndex].Tag = true;
                if (_DataGridView[e.ColumnIndex, e.RowIndex].Value == _BlinkNoImage)
                    _DataGridView[e.ColumnIndex, e.RowIndex].Value = _BlinkYesImage;
                else
                    _DataGridView[e.ColumnIndex, e.RowIndex].Value = _BlinkNoImage;
            }
        }

        /// <summary>
        /// Unlike the cell handlers, this marks the whole column as changed rather than the clicked
        /// cell, and it changes no value itself.
        /// </summary>
        private void SetShape(object sender, DataGridViewCellMouseEventArgs e)
        {
            if (sender is DataGridView && e.ColumnIndex >= 0 && e.RowIndex >= 0)
            {
                var _DataGridView = (DataGridView)sender;
                _DataGridView.Columns[e.ColumnIndex].Tag = true;
            }
        }

        /// <summary>
        /// Handles a press inside an image-button cell of dgvSymbolsNormal. The event args carry
        /// only indices and ClickedObj, so the grid is fixed here rather than taken from a sender.
        /// ClickedObj 0 clears the symbol, using the same Point(-1, -1) tag and empty-symbol image
        /// that SetImage assigns when there is no symbol. ClickedObj 1 reads the stored group and
        /// number from the Point in Tag, with -1 for both when Tag is not a Point. Other values do
        /// nothing.
        /// </summary>
        private void DGVImageButtonCellClicked_Normal(ValvoTra.DataGridViewImageButtonCellMouseEventArgs e)
        {
            DataGridView _DataGridView = dgvSymbolsNormal;
            int _X, _Y;
            switch (e.ClickedObj)
            {
                case 0: // Delete
                    {
                        _DataGridView[e.ColumnIndex, e.RowIndex].Tag = new Point(-1, -1);
                        _DataGridView[e.ColumnIndex, e.RowIndex].Value = Resources._32x32_Kein_Symbol;
                        break;
                    }

                case 1:
                    {
                        _X = -1;
                        _Y = -1;
                        // The is Point test is false for null, so the unboxing below runs only on
                        // a Point.
                        if (_DataGridView[e.ColumnIndex, e.RowIndex].Tag is not null && _DataGridView[e.ColumnIndex, e.RowIndex].Tag is Point)
                        {
                            _X = ((Point)_DataGridView[e.ColumnIndex, e.RowIndex].Tag).X;
                            _Y = ((Point)_DataGridView[e.ColumnIndex, e.RowIndex].Tag).Y;
                        }

                        break;
                    }
            }

            _DataGridView = null;
        }

        /// <summary>
        /// Same behavior as DGVImageButtonCellClicked_Normal, applied to dgvSymbolsMouseOver.
        /// </summary>
        private void DGVImageButtonCellClicked_MouseOver(ValvoTra.DataGridViewImageButtonCellMouseEventArgs e)
        {
            DataGridView _DataGridView = dgvSymbolsMouseOver;
            int _X, _Y;
            switch (e.ClickedObj)
            {
                case 0: // Delete
                    {
                        _DataGridView[e.ColumnIndex, e.RowIndex].Tag = new Point(-1, -1);
                        _DataGridView[e.ColumnIndex, e.RowIndex].Value = Resources._32x32_Kein_Symbol;
                        break;
                    }

                case 1:
                    {
                        _X = -1;
                        _Y = -1;
                        if (_DataGridView[e.ColumnIndex, e.RowIndex].Tag is not null && _DataGridView[e.ColumnIndex, e.RowIndex].Tag is Point)
                        {
                            _X = ((Point)_DataGridView[e.ColumnIndex, e.RowIndex].Tag).X;
                            _Y = ((Point)_DataGridView[e.ColumnIndex, e.RowIndex].Tag).Y;
                        }

                        break;
                    }
            }

            _DataGridView = null;
        }

        /// <summary>
        /// Same behavior as DGVImageButtonCellClicked_Normal, applied to dgvSymbolsMouseDown.
        /// </summary>
        private void DGVImageButtonCellClicked_MouseDown(ValvoTra.DataGridViewImageButtonCellMouseEventArgs e)
        {
            DataGridView _DataGridView = dgvSymbolsMouseDown;
            int _X, _Y;
            switch (e.ClickedObj)
            {
                case 0: // Delete
                    {
                        _DataGridView[e.ColumnIndex, e.RowIndex].Tag = new Point(-1, -1);
                        _DataGridView[e.ColumnIndex, e.RowIndex].Value = Resources._32x32_Kein_Symbol;
                        break;
                    }

                case 1:
                    {
                        _X = -1;
                        _Y = -1;
                        if (_DataGridView[e.ColumnIndex, e.RowIndex].Tag is not null && _DataGridView[e.ColumnIndex, e.RowIndex].Tag is Point)
                        {
                            _X = ((Point)_DataGridView[e.ColumnIndex, e.RowIndex].Tag).X;
                            _Y = ((Point)_DataGridView[e.ColumnIndex, e.RowIndex].Tag).Y;
                        }

                        break;
                    }
            }

            _DataGridView = null;
        }

        /// <summary>
        /// Handles the button in a text column of dgvTextsFontsNormal. The Tag of row 0 in that
        /// column stores the chosen text as a 1-based row number, with 0 meaning none. Rows 0 to
        /// LanguageCount - 1 show that text in each language, so the grid needs at least
        /// LanguageCount rows. ClickedObj 0 resets the column to none; ClickedObj 1 opens
        /// frmFeldTexte at the stored row and applies the selection.
        /// </summary>
        private void DGVTextBoxButtonCellClicked_Normal(ValvoTra.DataGridViewImageButtonCellMouseEventArgs e)
        {
            DataGridView _DataGridView = dgvTextsFontsNormal;
            int _Row = 0, _I;
            switch (e.ClickedObj)
            {
                case 0:
                    {
                        _DataGridView[e.ColumnIndex, 0].Tag = 0;
                        // Each language row gets the placeholder Chr(187) + "0" + Chr(171), the
                        // same pattern used below for a numbered text that has no entry.
                        for (_I = 0; _I <= GlobalFile.glbProject.LanguageCount - 1; _I++)
                            _DataGridView[e.ColumnIndex, _I].Value = Conversions.ToString(Strings.Chr(187)) + "0" + Conversions.ToString(Strings.Chr(171));
                        _DataGridView.Columns[e.ColumnIndex].Tag = true;
                        break;
                    }

                case 1:
                    {
                        // Only an int Tag is taken as the current row; otherwise 0 is passed to
                        // frmFeldTexte.
                        if (_DataGridView[e.ColumnIndex, 0].Tag is not null && _DataGridView[e.ColumnIndex, 0].Tag is Int32)
                            _Row = Conversions.ToInteger(_DataGridView[e.ColumnIndex, 0].Tag);
                        var _Form = new frmFeldTexte(Conversions.ToShort(1), _Row);
                        // ShowDialog returns a DialogResult, which is cast here to MsgBoxResult.
                        // OK and No have the same numeric values in both enums, so these tests
                        // match the dialog's OK and No results. Any other result leaves the column
                        // unchanged and unmarked.
                        MsgBoxResult _Result = (MsgBoxResult)_Form.ShowDialog();
                        if (_Result == MsgBoxResult.Ok)
                        {
                            // The stored number is the selected row index plus 1; picking the
                            // third row (index 2) stores 3. This needs the dialog's grid to have a
                            // current row when it returns OK.
                            _DataGridView[e.ColumnIndex, 0].Tag = _Form.dgvFeldTexte.CurrentRow.Index + 1;
                            for (_I = 0; _I <= GlobalFile.glbProject.LanguageCount - 1; _I++)
                            {
                                // Column _I of the dialog grid is read as language _I, so that
                                // grid needs at least LanguageCount columns. An empty entry is
                                // shown as its row number between Chr(187) and Chr(171), for
                                // example 3 for index 2.
                                if (_Form.dgvFeldTexte[_I, _Form.dgvFeldTexte.CurrentRow.Index].Value is not null)
                                    _DataGridView[e.ColumnIndex, _I].Value = RuntimeHelpers.GetObjectValue(_Form.dgvFeldTexte[_I, _Form.dgvFeldTexte.CurrentRow.Index].Value);
                                else
                                    _DataGridView[e.ColumnIndex, _I].Value = Conversions.ToString(Strings.Chr(187)) + (_Form.dgvFeldTexte.CurrentRow.Index + 1).ToString() + Conversions.ToString(Strings.Chr(171));
                            }

                            _DataGridView.Columns[e.ColumnIndex].Tag = true;
                        }
                        else if (_Result == MsgBoxResult.No)
                        {
                            // A No result clears the choice exactly as ClickedObj 0 does.
                            _DataGridView[e.ColumnIndex, 0].Tag = 0;
                            for (_I = 0; _I <= GlobalFile.glbProject.LanguageCount - 1; _I++)
                                _DataGridView[e.ColumnIndex, _I].Value = Conversions.ToString(Strings.Chr(187)) + "0" + Conversions.ToString(Strings.Chr(171));
                            _DataGridView.Columns[e.ColumnIndex].Tag = true;
                        }

                        // The dialog is disposed only after its grid has been read.
                        _Form.Dispose();
                        _Form = null;
                        break;
                    }
            }

            _DataGridView = null;
        }

        /// <summary>
        /// Same behavior as DGVTextBoxButtonCellClicked_Normal, applied to dgvTextsFontsMouseOver.
        /// </summary>
        private void DGVTextBoxButtonCellClicked_MouseOver(ValvoTra.DataGridViewImageButtonCellMouseEventArgs e)
        {
            DataGridView _DataGridView = dgvTextsFontsMouseOver;
            int _Row = 0, _I;
            switch (e.ClickedObj)
            {
                case 0:
                    {
                        _DataGridView[e.ColumnIndex, 0].Tag = 0;
                        for (_I = 0; _I <= GlobalFile.glbProject.LanguageCount - 1; _I++)
                            _DataGridView[e.ColumnIndex, _I].Value = Conversions.ToString(Strings.Chr(187)) + "0" + Conversions.ToString(Strings.Chr(171));
                        _DataGridView.Columns[e.ColumnIndex].Tag = true;
                        break;
                    }

                case 1:
                    {
                        if (_DataGridView[e.ColumnIndex, 0].Tag is not null && _DataGridView[e.ColumnIndex, 0].Tag is Int32)
                            _Row = Conversions.ToInteger(_DataGridView[e.ColumnIndex, 0].Tag);
                        var _Form = new frmFeldTexte(Conversions.ToShort(1), _Row);
                        MsgBoxResult _Result = (MsgBoxResult)_Form.ShowDialog();
                        if (_Result == MsgBoxResult.Ok)
                        {
                            _DataGridView[e.ColumnIndex, 0].Tag = _Form.dgvFeldTexte.CurrentRow.Index + 1;
                            for (_I = 0; _I <= GlobalFile.glbProject.LanguageCount - 1; _I++)
                            {
                                if (_Form.dgvFeldTexte[_I, _Form.dgvFeldTexte.CurrentRow.Index].Value is not null)
                                    _DataGridView[e.ColumnIndex, _I].Value = RuntimeHelpers.GetObjectValue(_Form.dgvFeldTexte[_I, _Form.dgvFeldTexte.CurrentRow.Index].Value);
                                else
                                    _DataGridView[e.ColumnIndex, _I].Value = Conversions.ToString(Strings.Chr(187)) + (_Form.dgvFeldTexte.CurrentRow.Index + 1).ToString() + Conversions.ToString(Strings.Chr(171));
                            }

                            _DataGridView.Columns[e.ColumnIndex].Tag = true;
                        }
                        else if (_Result == MsgBoxResult.No)
                        {
                            _DataGridView[e.ColumnIndex, 0].Tag = 0;
                            for (_I = 0; _I <= GlobalFile.glbProject.LanguageCount - 1; _I++)
                                _DataGridView[e.ColumnIndex, _I].Value = Conversions.ToString(Strings.Chr(187)) + "0" + Conversions.ToString(Strings.Chr(171));
                            _DataGridView.Columns[e.ColumnIndex].Tag = true;
                        }

                        _Form.Dispose();
                        _Form = null;
                        break;
                    }
            }

            _DataGridView = null;
        }

        /// <summary>
        /// Same behavior as DGVTextBoxButtonCellClicked_Normal, applied to dgvTextsFontsMouseDown.
        /// </summary>
        private void DGVTextBoxButtonCellClicked_MouseDown(ValvoTra.DataGridViewImageButtonCellMouseEventArgs e)
        {
            DataGridView _DataGridView = dgvTextsFontsMouseDown;
            int _Row = 0, _I;
            switch (e.ClickedObj)
            {
                case 0:
                    {
                        _DataGridView[e.ColumnIndex, 0].Tag = 0;
                        for (_I = 0; _I <= GlobalFile.glbProject.LanguageCount - 1; _I++)
                            _DataGridView[e.ColumnIndex, _I].Value = Conversions.ToString(Strings.Chr(187)) + "0" + Conversions.ToString(Strings.Chr(171));
                        _DataGridView.Columns[e.ColumnIndex].Tag = true;
                        break;
                    }

                case 1:
                    {
                        if (_DataGridView[e.ColumnIndex, 0].Tag is not null && _DataGridView[e.ColumnIndex, 0].Tag is Int32)
                            _Row = Conversions.ToInteger(_DataGridView[e.ColumnIndex, 0].Tag);
                        var _Form = new frmFeldTexte(Conversions.ToShort(1), _Row);
                        MsgBoxResult _Result = (MsgBoxResult)_Form.ShowDialog();
                        if (_Result == MsgBoxResult.Ok)
                        {
                            _DataGridView[e.ColumnIndex, 0].Tag = _Form.dgvFeldTexte.CurrentRow.Index + 1;
                            for (_I = 0; _I <= GlobalFile.glbProject.LanguageCount - 1; _I++)
                            {
                                if (_Form.dgvFeldTexte[_I, _Form.dgvFeldTexte.CurrentRow.Index].Value is not null)
                                    _DataGridView[e.ColumnIndex, _I].Value = RuntimeHelpers.GetObjectValue(_Form.dgvFeldTexte[_I, _Form.dgvFeldTexte.CurrentRow.Index].Value);
                                else
                                    _DataGridView[e.ColumnIndex, _I].Value = Conversions.ToString(Strings.Chr(187)) + (_Form.dgvFeldTexte.CurrentRow.Index + 1).ToString() + Conversions.ToString(Strings.Chr(171));
                            }

                            _DataGridView.Columns[e.ColumnIndex].Tag = true;
                        }
                        else if (_Result == MsgBoxResult.No)
                        {
                            _DataGridView[e.ColumnIndex, 0].Tag = 0;
                            for (_I = 0; _I <= GlobalFile.glbProject.LanguageCount - 1; _I++)
                                _DataGridView[e.ColumnIndex, _I].Value = Conversions.ToString(Strings.Chr(187)) + "0" + Conversions.ToString(Strings.Chr(171));
                            _DataGridView.Columns[e.ColumnIndex].Tag = true;
                        }

                        _Form.Dispose();
                        _Form = null;
                        break;
                    }
            }

            _DataGridView = null;
        }

        /// <summary>
        /// Only a click on the last column opens a font dialog. On OK, that cell's Tag holds a new
        /// Font with the chosen face, style, unit and character set and the size rounded to a whole
        /// number, and its text shows the face and the rounded size. Math.Round rounds halves to
        /// even, so 10.5 becomes 10 and 11.5 becomes 12. The other columns of the row get a size-10
        /// preview in the same face and style, and the row Tag is set to true.
        /// </summary>
        private void ChangeFont(object sender, DataGridViewCellMouseEventArgs e)
        {
            if (sender is DataGridView)
            {
                var _DataGridView = (DataGridView)sender;
                if (e.ColumnIndex >= 0 && e.RowIndex >= 0)
                {
                    if (e.ColumnIndex == _DataGridView.ColumnCount - 1)
                    {
                        var _FontDialog = new FontDialog();
                        if (_FontDialog.ShowDialog() == DialogResult.OK)
                        {
                            _DataGridView[e.ColumnIndex, e.RowIndex].Tag = new Font(_FontDialog.Font.Name, (float)Math.Round((double)_FontDialog.Font.Size), _FontDialog.Font.Style, _FontDialog.Font.Unit, _FontDialog.Font.GdiCharSet);
                            _DataGridView[e.ColumnIndex, e.RowIndex].Value = _FontDialog.Font.Name + ", " + Math.Round((double)_FontDialog.Font.Size).ToString();
                            var _DemoFont = new Font(_FontDialog.Font.Name, 10f, _FontDialog.Font.Style, _FontDialog.Font.Unit, _FontDialog.Font.GdiCharSet);
                            // The loop covers columns 0 to ColumnCount - 2, every column except
                            // the font column; with four columns that is 0, 1 and 2.
                            for (int _I = 0, _LastCol = _DataGridView.ColumnCount - 2; _I <= _LastCol; _I++)
                                _DataGridView[_I, e.RowIndex].Style.Font = (Font)_DemoFont.Clone();
                            _DemoFont.Dispose();
                            _DemoFont = null;
                            _DataGridView.Rows[e.RowIndex].Tag = true;
                        }

                        _FontDialog.Dispose();
                        _FontDialog = null;
                    }
                }

                _DataGridView = null;
            }
        }

        /// <summary>
        /// Marks the check box as changed through its Tag; senders of other types are ignored.
        /// </summary>
        private void CheckBoxValueChanged(object sender, EventArgs e)
        {
            if (sender is CheckBox)
                ((CheckBox)sender).Tag = true;
        }

        /// <summary>
        /// Marks the combo box as changed through its Tag; senders of other types are ignored.
        /// </summary>
        private void ComboBoxValueChanged(object sender, EventArgs e)
        {
            if (sender is ComboBox)
                ((ComboBox)sender).Tag = true;
        }

        /// <summary>
        /// Marks the numeric field as changed through its Tag; senders of other types are ignored.
        /// </summary>
        private void NumericUpDownChanged(object sender, EventArgs e)
        {
            if (sender is NumericUpDown)
                ((NumericUpDown)sender).Tag = true;
        }

        /// <summary>
        /// Shows a symbol in a cell from its group gr and number nr, stored in Tag as Point(gr, nr)
        /// with the group as X. If either value is -1, the cell gets Point(-1, -1) and the
        /// empty-symbol image, matching the delete action of the image-button handlers. When a
        /// symbol file is found it is scaled by fitImage; otherwise a 64x32 bitmap with only the
        /// group and number labels is drawn.
        /// </summary>
        private void SetImage(int gr, int nr, DataGridViewCell cell)
        {
            if (gr != -1 && nr != -1)
            {
                cell.Tag = new Point(gr, nr);
                // The path is built from the group and number, each formatted to two digits, e.g.
                // gr 3, nr 7 gives 03\07 under SymbolPath. The extension is chosen by probing
                // this path; when none of the three files exists the
                // path becomes empty and the text-only preview below is drawn.
                string _TestPath = GlobalFile.SymbolPath + Strings.Format(gr, "00") + Path.DirectorySeparatorChar + Strings.Format(nr, "00");
                if (File.Exists(_TestPath + ".wmf"))
                    _TestPath += ".wmf";
                else if (File.Exists(_TestPath + ".bmp"))
                    _TestPath += ".bmp";
                else if (File.Exists(_TestPath + ".png"))
                    _TestPath += ".png";
                else
                    _TestPath = string.Empty;
                if (File.Exists(_TestPath))
                {
                    // The stream is closed only after fitImage has returned its newly drawn
                    // bitmap, which holds its own copy of the pixels.
                    var _Stream = new FileStream(_TestPath, FileMode.Open, FileAccess.Read);
                    cell.Value = fitImage(_Stream, gr, nr);
                    _Stream.Close();
                    _Stream.Dispose();
                    _Stream = null;
                }
                else
                {
                    // The label-only preview uses the same layout as fitImage: a 12-pixel
                    // sans-serif font, the group at y 0 and the number at y 12, both starting at
                    // the left edge of a 64x32 bitmap.
                    var _Bitmap = new Bitmap(64, 32);
                    var _Graphics = Graphics.FromImage(_Bitmap);
                    _Graphics.DrawString(GlobalFile.Language.GetString("*SymbolGroup") + Strings.Format(gr, "00"), new Font(FontFamily.GenericSansSerif, 12f, FontStyle.Regular, GraphicsUnit.Pixel), Brushes.Black, 0f, 0f);
                    _Graphics.DrawString(GlobalFile.Language.GetString("*SymbolNr") + Strings.Format(nr, "00"), new Font(FontFamily.GenericSansSerif, 12f, FontStyle.Regular, GraphicsUnit.Pixel), Brushes.Black, 0f, 12f);
                    _Graphics.Dispose();
                    cell.Value = _Bitmap;
                }
            }
            else
            {
                cell.Tag = new Point(-1, -1);
                cell.Value = Resources._32x32_Kein_Symbol;
            }
        }

        /// <summary>
        /// Builds the 64x32 preview, with the labels on the left and the symbol drawn at x 32,
        /// scaled down to fit 32x32 with its aspect ratio kept. An image no larger than 32 pixels
        /// on both sides is drawn at its own size.
        /// </summary>
        private Image fitImage(FileStream imgStream, int gr, int nr)
        {
            System.Drawing.Image maxImage = System.Drawing.Image.FromStream(imgStream);
            int imgHeight = maxImage.Height;
            int imgWidth = maxImage.Width;
            int maxWidth = 32;
            int maxHeight = 32;
            System.IntPtr callback = default;
            Image _Image;
            // The longer side becomes 32 and the other is scaled by the same factor and rounded:
            // 64x48 becomes 32x24, 40x80 becomes 16x32, and a square 50x50 becomes 32x32.
            if (imgWidth > maxWidth | imgHeight > maxHeight)
            {
                if (imgWidth > imgHeight)
                    _Image = maxImage.GetThumbnailImage(maxWidth, (int)Math.Round(imgHeight * (maxWidth / (double)imgWidth)), null, callback);
                else if (imgHeight > imgWidth)
                    _Image = maxImage.GetThumbnailImage((int)Math.Round(imgWidth * (maxHeight / (double)imgHeight)), maxHeight, null, callback);
                else
                    _Image = maxImage.GetThumbnailImage(maxWidth, maxHeight, null, callback);
            }
            else
                _Image = maxImage;
            var _Bitmap = new Bitmap(64, 32);
            var _Graphics = Graphics.FromImage(_Bitmap);
            _Graphics.DrawString(GlobalFile.Language.GetString("*SymbolGroup") + Strings.Format(gr, "00"), new Font(FontFamily.GenericSansSerif, 12f, FontStyle.Regular, GraphicsUnit.Pixel), Brushes.Black, 0f, 0f);
            _Graphics.DrawString(GlobalFile.Language.GetString("*SymbolNr") + Strings.Format(nr, "00"), new Font(FontFamily.GenericSansSerif, 12f, FontStyle.Regular, GraphicsUnit.Pixel), Brushes.Black, 0f, 12f);
            // The image is drawn at x 32 so the symbol sits right of the labels. After the step
            // above it is at most 32 wide and 32 high, so it stays inside the bitmap.
            _Graphics.DrawImage(_Image, 32, 0, _Image.Width, _Image.Height);
            _Graphics.Dispose();
            return _Bitmap;
        }

        /// <summary>
        /// Closes without calling SaveStyles.
        /// </summary>
        private void btnCancel_Click(object sender, EventArgs e)
        {
            Close();
        }

        /// <summary>
        /// SaveStyles runs before Close, so it works while the form's grids and controls are still
        /// open.
        /// </summary>
        private void btnOK_Click(object sender, EventArgs e)
        {
            SaveStyles();
            Close();
        }
    }
}
