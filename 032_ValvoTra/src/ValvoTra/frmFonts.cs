/*
 * Lists the installed font families in a grid, marks fixed-width ones with an icon, and previews
 * the selected family in a read-only sample text box. Load restores the window state and column
 * widths, translates the header keys, then fills one row per family. Each selection change calls
 * changefont to restyle the preview. In mode 1 a click on a row header closes the form with
 * DialogResult.OK so the caller can read selectedFont. On closing, the row header and column
 * widths are written to VSettings.xml under an element named after the form.
 */
namespace ValvoTra
{
    using System.Drawing;
    using System.Windows.Forms;
    using System.Xml;
    using Microsoft.VisualBasic;

    public partial class frmFonts
    {
        /// <summary>
        /// Only the value 1 is ever tested, in dgvFonts_CellMouseClick; any other value behaves
        /// like 0.
        /// </summary>
        private byte m_mode; // 0 = Nur anzeigen , 1 = Anzeigen und in ein Steuerelement Übernehmen
        /// <summary>
        /// Shared icons that isFontProportional returns as the values of the grid's image column.
        /// </summary>
        private Image m_imgProportional, m_imgNotProportional;

        private void frmFonts_FormClosing(object sender, FormClosingEventArgs e)
        {
            // SaveCellWidths rewrites this form's element in VSettings.xml on every close, so
            // LoadCellWidths restores the widths of the last session.
            GlobalFile.SaveFormState(this, "");
            SaveCellWidths();
        }

        public frmFonts(byte mode)
        {
            // Handlers are attached before InitializeComponent; the grid's CellMouseClick and
            // SelectionChanged handlers are wired by the dgvFonts property setter when
            // InitializeComponent assigns the grid.
            this.FormClosing += frmFonts_FormClosing;
            this.HelpRequested += frmFonts_HelpRequested;
            this.KeyUp += frmFonts_KeyUp;
            this.Load += frmFonts_Load;
            this.InitializeComponent();

            this.m_mode = mode;
        }

        private void frmFonts_HelpRequested(object sender, HelpEventArgs hlpevent)
        {
            GlobalFile.CallHelp(this, 7550);
        }

        private void frmFonts_KeyUp(object sender, KeyEventArgs e)
        {
            // KeyPreview is set in the designer, so Escape reaches the form even while the grid
            // has focus.
            if
                (e.KeyCode == Keys.Escape)
            {
                this.Close();
            }
        }

        private void frmFonts_Load(object sender, System.EventArgs e)
        {
            GlobalFile.LoadFormState(this, "");
            LoadCellWidths();

            // Column headers hold keys such as "*Font" from the designer, and each is replaced by
            // its translated text.
            foreach (DataGridViewColumn column in this.dgvFonts.Columns)
                column.HeaderCell.Value = GlobalFile.Language.GetString((string)column.HeaderCell.Value);

            // The icons are scaled to 20×20 and must exist before the loop below, because
            // isFontProportional returns these fields as the cell values.
            m_imgProportional = new Bitmap(ValvoTra.My.Resources.Resources.button_ok, 20, 20);
            m_imgNotProportional = new Bitmap(ValvoTra.My.Resources.Resources._24_em_cross, 20, 20);

            // Replaces the designer's sample text; Constants.vbCrLf splits it into lines in the
            // multiline box.
            TextBox1.Text = string.Format("ABCDEFGHIJKLMNOPQRSTUVW{0}abcdefghijklmnopqrstuvw{0}0123456789 {0}!\"§$%&/()=?`*'ÖÄÜ:;",
                                            Constants.vbCrLf);

            var iif = new System.Drawing.Text.InstalledFontCollection();
            // RowCount is set first so that Rows[i] and the cell indexer exist for every index the
            // loop visits.
            this.dgvFonts.RowCount = iif.Families.Length;

            try
            {
                var loopTo = iif.Families.Length - 1;
                for (int i = 0; i <= loopTo; i++)
                {
                    // Row headers show 1-based numbers, e.g. index 0 shows "1".
                    this.dgvFonts.Rows[i].HeaderCell.Value = (i + 1).ToString();

                    this.dgvFonts[0, i].Value = iif.Families[i].Name;

                    // The test font is 10 pt in the first available style in the order Regular,
                    // Bold, Italic, Strikeout, Underline; a family with none of these gets no
                    // proportional value.
                    if (iif.Families[i].IsStyleAvailable(FontStyle.Regular))
                        this.dgvFonts[1, i].Value = isFontProportional(new Font(iif.Families[i], 10f));
                    else if (iif.Families[i].IsStyleAvailable(FontStyle.Bold))
                        this.dgvFonts[1, i].Value = isFontProportional(new Font(iif.Families[i], 10f, FontStyle.Bold));
                    else if (iif.Families[i].IsStyleAvailable(FontStyle.Italic))
                        this.dgvFonts[1, i].Value = isFontProportional(new Font(iif.Families[i], 10f, FontStyle.Italic));
                    else if (iif.Families[i].IsStyleAvailable(FontStyle.Strikeout))
                        this.dgvFonts[1, i].Value = isFontProportional(new Font(iif.Families[i], 10f, FontStyle.Strikeout));
                    else if (iif.Families[i].IsStyleAvailable(FontStyle.Underline))
                        this.dgvFonts[1, i].Value = isFontProportional(new Font(iif.Families[i], 10f, FontStyle.Underline));
                }
            }
            catch (System.Exception ex)
            {
                // An exception ends the loop early, leaving the remaining rows with empty cells,
                // and shows the full exception text.
                Interaction.MsgBox(ex.ToString());
            }

            // The caption counts rows, e.g. 312 families give "312 " followed by the translated
            // "*installedFonts" text.
            this.Text = this.dgvFonts.RowCount + " " + GlobalFile.Language.GetString("*installedFonts");
        }

        public void changefont()
        {
            // The name comes from column 0 of the current row; a null cell leaves the preview
            // unchanged.
            string value = (string)dgvFonts.Rows[dgvFonts.CurrentRow.Index].Cells[0].Value;
            if (value != null)
            {
                var f = new FontFamily((string)dgvFonts.Rows[dgvFonts.CurrentRow.Index].Cells[0].Value);
                // The preview keeps its size and reuses its current style when the family supports
                // it; otherwise the first available style in the order Regular, Bold, Italic,
                // Strikeout, Underline is taken, e.g. a bold preview switched to a family with
                // only Regular becomes Regular.
                if (f.IsStyleAvailable(TextBox1.Font.Style) == false)
                {
                    if (f.IsStyleAvailable(FontStyle.Regular) == true)
                        TextBox1.Font = new Font(value, TextBox1.Font.Size, FontStyle.Regular);
                    else if (f.IsStyleAvailable(FontStyle.Bold) == true)
                        TextBox1.Font = new Font(value, TextBox1.Font.Size, FontStyle.Bold);
                    else if (f.IsStyleAvailable(FontStyle.Italic) == true)
                        TextBox1.Font = new Font(value, TextBox1.Font.Size, FontStyle.Italic);
                    else if (f.IsStyleAvailable(FontStyle.Strikeout) == true)
                        TextBox1.Font = new Font(value, TextBox1.Font.Size, FontStyle.Strikeout);
                    else if (f.IsStyleAvailable(FontStyle.Underline) == true)
                        TextBox1.Font = new Font(value, TextBox1.Font.Size, FontStyle.Underline);
                }
                else
                    TextBox1.Font = new Font(value, TextBox1.Font.Size, TextBox1.Font.Style);
            }
        }

        /// <summary>
        /// Measures the widths of "M" and "I", each rounded to whole pixels, and returns
        /// m_imgNotProportional when they match (a fixed-width font). For example, 9.6 and 9.4 both
        /// round to 10 and count as equal, while 12 and 4 do not.
        /// </summary>
        private Image isFontProportional(Font f)
        {
            // The PictureBox serves only to obtain a Graphics for measuring, and is disposed after
            // that Graphics.
            var bitmap = new PictureBox();
            var g = bitmap.CreateGraphics();
            var size = g.MeasureString("M", f);
            int i = (int)System.Math.Round(size.Width);
            size = g.MeasureString("I", f);
            int p = (int)System.Math.Round(size.Width);
            g.Dispose();
            bitmap.Dispose();
            if (i == p)
                return this.m_imgNotProportional;
            else
                return this.m_imgProportional;
        }

        private void dgvFonts_CellMouseClick(object sender, DataGridViewCellMouseEventArgs e)
        {
            if (this.m_mode == 1)
            {
                // ColumnIndex -1 means the click was on the row header, so only those clicks
                // confirm the choice in mode 1; clicks on cells just change the selection.
                if (e.ColumnIndex == -1)
                {
                    this.DialogResult = DialogResult.OK;
                    this.Close();
                }
            }
        }

        public FontFamily selectedFont
        {
            get
            {
                // A new FontFamily is built from the name in column 0 of the current row on each
                // read, so it reflects the row selected when the form closed.
                return new FontFamily(this.dgvFonts[0, this.dgvFonts.CurrentRow.Index].Value.ToString());
            }
        }

        private void dgvFonts_SelectionChanged(object sender, System.EventArgs e)
        {
            // Runs changefont for each new selection, so the preview follows keyboard and mouse
            // navigation alike.
            changefont();
        }

        private void SaveCellWidths()
        {
            string path = "";
            // Both branches yield the same file, e.g. "C:\App\" and "C:\App" both give
            // "C:\App\VSettings.xml".
            if (GlobalFile.SysPath.EndsWith(System.IO.Path.DirectorySeparatorChar.ToString()) == true)
                path = GlobalFile.SysPath + "VSettings.xml";
            else
                path = GlobalFile.SysPath + @"\" + "VSettings.xml";

            try
            {
                XmlDocument doc = new XmlDocument();
                // With XmlResolver null, external resources referenced by the file are not fetched
                // while loading.
                doc.XmlResolver = null;
                XmlNode nodeForm = null;
                if (System.IO.File.Exists(path) == true)
                {
                    doc.Load(path);

                    XmlNode nodeSettings = doc["ValvoTra_Settings"];
                    if (nodeSettings != null)
                    {
                        // An existing element for this form is emptied with RemoveAll so old width
                        // entries are not duplicated; a missing one is appended.
                        nodeForm = nodeSettings[this.Name];
                        if (nodeForm == null)
                            nodeForm = nodeSettings.AppendChild(doc.CreateElement(this.Name));
                        else
                            nodeForm.RemoveAll();
                    }
                }
                else
                {
                    // A missing file gets a fresh ValvoTra_Settings root holding this form's
                    // element, which Save below writes out.
                    XmlNode nodeSettings = doc.AppendChild(doc.CreateElement("ValvoTra_Settings"));
                    nodeForm = nodeSettings.AppendChild(doc.CreateElement(this.Name));
                }

                // Header_Cell holds the row header width, followed by one element per column,
                // named after column.Name, holding its width in pixels.
                XmlNode node = nodeForm.AppendChild(doc.CreateElement("Header_Cell"));
                node.InnerText = this.dgvFonts.RowHeadersWidth.ToString();

                foreach (DataGridViewColumn column in this.dgvFonts.Columns)
                {
                    node = nodeForm.AppendChild(doc.CreateElement(column.Name));
                    node.InnerText = column.Width.ToString();
                }

                doc.Save(path);
            }
            catch (System.UnauthorizedAccessException ex)
            {
                // Access errors and other errors are logged and reported with different translated
                // messages; in both cases the widths are not saved.
                GlobalFile.WriteToErrorLog(ex.ToString());
                Interaction.MsgBox(GlobalFile.Language.GetString("*AccessErrorSettings"), MsgBoxStyle.Exclamation);
            }
            catch (System.Exception ex)
            {
                GlobalFile.WriteToErrorLog(ex.ToString());
                Interaction.MsgBox(GlobalFile.Language.GetString("*UnknownErrorSettings"), MsgBoxStyle.Exclamation);
            }
        }

        private void LoadCellWidths()
        {
            string path = "";
            if (GlobalFile.SysPath.EndsWith(System.IO.Path.DirectorySeparatorChar.ToString()) == true)
                path = GlobalFile.SysPath + "VSettings.xml";
            else
                path = GlobalFile.SysPath + @"\" + "VSettings.xml";

            // Without a settings file the designer widths stay in effect.
            if (System.IO.File.Exists(path) == true)
            {
                try
                {
                    XmlDocument doc = new XmlDocument();
                    doc.XmlResolver = null;
                    doc.Load(path);

                    XmlNode nodeSettings = doc["ValvoTra_Settings"];
                    if (nodeSettings != null)
                    {
                        XmlNode nodeForm = nodeSettings[this.Name];
                        if (nodeForm != null)
                        {
                            // Conversion.Val reads the leading number of the text, e.g. "120"
                            // gives 120, which is then rounded to an int.
                            this.dgvFonts.RowHeadersWidth = (int)System.Math.Round(Conversion.Val(nodeForm["Header_Cell"].InnerText));

                            foreach (DataGridViewColumn column in this.dgvFonts.Columns)
                            {
                                // Columns without a stored element keep their current width.
                                if (nodeForm[column.Name] != null)
                                    this.dgvFonts.Columns[column.Name].Width =
                                        (int)System.Math.Round(Conversion.Val(nodeForm[column.Name].InnerText));
                            }
                        }
                    }
                }
                catch (System.UnauthorizedAccessException ex)
                {
                    // Errors while loading are only logged, with no message, so the form still
                    // opens.
                    GlobalFile.WriteToErrorLog(ex.ToString());
                }
                catch (System.Exception ex)
                {
                    GlobalFile.WriteToErrorLog(ex.ToString());
                }
            }
        }
    }
}
