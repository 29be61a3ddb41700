/*
 * Lists the colour palette files in the project folder and, depending on the action passed in,
 * lets the user type a new palette name or pick an existing one. The chosen name is kept in
 * _paletteName, set from the text box or the list, and the public GetPalette and SavePalette both
 * rely on it and on GlobalFile.glbProject.Path. A palette file is four bytes per colour in A, R,
 * G, B order, which SavePalette writes and GetPalette reads back. Load sets the caption and the
 * name box's state, lays out the buttons and fills the list, and Resize lays out the buttons
 * again.
 */
using System;
using System.Windows.Forms;
using System.IO;
using System.Drawing;
using Microsoft.VisualBasic;

namespace ValvoTra
{
    public partial class frmColorPaletteManager
    {
        /// <summary>
        /// Appended to every name taken from the text box or the list, and used as the filter when
        /// listing files; the list itself shows names without it.
        /// </summary>
        private const string EXTENSION = ".cpl";

        /// <summary>
        /// Holds the full file name including the extension, or empty when nothing has been chosen.
        /// </summary>
        private string _paletteName;
        /// <summary>
        /// Fixed at construction; Load uses it to pick the caption and to decide whether the name
        /// box can be edited.
        /// </summary>
        private ColorPaletteAction _action;

        public frmColorPaletteManager(ColorPaletteAction action)
        {
            this.KeyUp += new KeyEventHandler(frmColorPaletteManager_KeyUp);
            this.Load += new EventHandler(frmColorPaletteManager_Load);
            this.Resize += new EventHandler(frmColorPaletteManager_Resize);

            // This call is required by the designer.
            InitializeComponent();

            // Add any initialization after the InitializeComponent() call.
            // Translate controls
            foreach (Control ctrl in this.Controls)
            {
                // Each designer text starting with "*" is used as a lookup key, so only controls
                // placed directly on the form get translated.
                ctrl.Text = GlobalFile.Language.GetString(ctrl.Text);
            }

            this._action = action;

            // Starting empty means GetPalette and SavePalette show "No palette name specified!"
            // until the user types or picks a name.
            this._paletteName = string.Empty;
            this.MinimumSize = new Size(200, 200);
            this.ShowInTaskbar = false;
            this.SizeGripStyle = SizeGripStyle.Hide;
        }

        /// <summary>
        /// The getter returns the stored file name with its extension when it came from the dialog;
        /// the setter stores the value as given and does not append the extension.
        /// </summary>
        public string PaletteName
        {
            get
            {
                return this._paletteName;
            }
            set
            {
                if (value != this._paletteName)
                {
                    this._paletteName = value;
                }
            }
        }

        /// <summary>
        /// Returns null when either part is null; an empty name makes Path.Combine return just the
        /// project folder.
        /// </summary>
        public string PalettePath
        {
            get
            {
                if (GlobalFile.glbProject.Path != null && this._paletteName != null)
                {
                    return Path.Combine(GlobalFile.glbProject.Path, this._paletteName);
                }
                else
                {
                    return null;
                }
            }
        }

        private void frmColorPaletteManager_KeyUp(System.Object sender, System.Windows.Forms.KeyEventArgs e)
        {
            Keys keyCode = e.KeyCode;
            // KeyPreview is set in the designer, so Escape reaches this handler even while the
            // list or the text box has focus.
            if (keyCode == Keys.Escape)
            {
                Close();
                e.Handled = true;
            }
            else
            {
                e.Handled = false;
            }
        }

        private void frmColorPaletteManager_Load(System.Object sender, System.EventArgs e)
        {
            // Set captions
            switch (this._action)
            {
                // Export lets the user type a new name or take one from the list.
                case ColorPaletteAction.Export:
                    this.Text = GlobalFile.Language.GetString("*ExportColorPalette");
                    txtPaletteName.Enabled = true;
                    break;
                // Import disables the box, so the name can only come from selecting an existing
                // file; any other action value leaves the designer caption.
                case ColorPaletteAction.Import:
                    this.Text = GlobalFile.Language.GetString("*ImportColorPalette");
                    txtPaletteName.Enabled = false;
                    break;
            }

            this.TopMost = true;
            this.FitButtons();
            // GetPalettes adds items without clearing the list, so it is called only here, once
            // per load.
            this.GetPalettes();
        }

        private void txtPaletteName_TextChanged(System.Object sender, System.EventArgs e)
        {
            // Any Text assignment raises this handler, including the one from a list selection,
            // even while the box is disabled.
            if (txtPaletteName.Text != null && txtPaletteName.Text.Trim() != string.Empty)
            {
                // Every keystroke rebuilds the file name with the extension appended, so typing
                // "warm" gives "warm.cpl". A name of only spaces leaves it empty, so the
                // non-empty checks in GetPalette and SavePalette catch it.
                this._paletteName = txtPaletteName.Text.Trim() + EXTENSION;
            }
            else
            {
                this._paletteName = string.Empty;
            }
        }

        private void lstPalettes_SelectedIndexChanged(System.Object sender, System.EventArgs e)
        {
            if (lstPalettes.SelectedItem != null)
            {
                // Setting the text raises TextChanged, which stores the trimmed name plus
                // extension; the next line then stores the untrimmed name, and that value is the
                // one kept.
                this.txtPaletteName.Text = lstPalettes.SelectedItem.ToString();
                this._paletteName = lstPalettes.SelectedItem.ToString() + EXTENSION;
            }
        }

        private void frmColorPaletteManager_Resize(System.Object sender, System.EventArgs e)
        {
            FitButtons();
        }

        #region "Functions"
        /// <summary>
        /// Puts both buttons under the list and splits the width between them. For example, with a
        /// client area of 273 by 175 and the list bottom at 128, OK becomes 47 tall and
        /// Math.Round(136.5) gives it a width of 136. Starting from its designer left of -1, OK's
        /// right edge is 135, so Cancel is 138 wide.
        /// </summary>
        private void FitButtons()
        {   // Fit buttons
            this.SuspendLayout();
            Button btn;
            btn = btnOK;
            btn.Height = this.ClientRectangle.Height - lstPalettes.Bottom;
            btn.Top = lstPalettes.Bottom;
            btn.Width = Convert.ToInt32(Math.Round(this.ClientRectangle.Width / 2.0d));
            btn = null;
            btn = btnCancel;
            btn.Top = lstPalettes.Bottom;
            // Cancel's Top was set on the line above, so this gives the same height as OK.
            btn.Height = this.ClientRectangle.Height - btn.Top;
            btn.Left = btnOK.Right;
            btn.Width = this.ClientRectangle.Width - btnOK.Right;
            btn = null;

            this.ResumeLayout(true);
        }

        /// <summary>
        /// If the project path is null or the folder is missing, the list stays empty and no
        /// message is shown.
        /// </summary>
        private void GetPalettes()
        {   // Read file and populate list with available palette files
            if (GlobalFile.glbProject.Path != null)
            {
                if (Directory.Exists(GlobalFile.glbProject.Path))
                {
                    DirectoryInfo dirInfo = new DirectoryInfo(GlobalFile.glbProject.Path);
                    FileInfo[] fileInfos = dirInfo.GetFiles("*" + EXTENSION);
                    if (fileInfos != null)
                    {
                        if (fileInfos.Length > 0)
                        {
                            for (int i = 0; i <= fileInfos.Length - 1; i++)
                            {
                                lstPalettes.Items.Add(Path.GetFileNameWithoutExtension(fileInfos[i].Name));
                            }
                        }
                    }
                    fileInfos = null;
                    dirInfo = null;
                }
            }
        }

        /// <summary>
        /// Shows a message box and returns null for a missing folder, an empty name, a missing
        /// file, a bad length or an exception; otherwise it returns one colour for each four bytes
        /// in the file.
        /// </summary>
        public Color[] GetPalette()
        {   // Load specified color palette
            Color[] colors = null;

            if (GlobalFile.glbProject.Path != null)
            {
                if (Directory.Exists(GlobalFile.glbProject.Path))
                {
                    if (this._paletteName != null && this._paletteName != string.Empty)
                    {
                        string filePath = Path.Combine(GlobalFile.glbProject.Path, _paletteName);
                        if (File.Exists(filePath))
                        {
                            FileStream fs = null;
                            try
                            {   // Open palette
                                fs = new FileStream(filePath, FileMode.Open, FileAccess.Read);
                                // The file must be non-empty and a whole number of four-byte
                                // colours. For example, 12 bytes give 3 colours, while 10 bytes
                                // are rejected as invalid.
                                if (fs.Length > 0 && fs.Length % 4 == 0)
                                {   // Read palette
                                    // The -1 + 1 cancels out, so the buffer is exactly the file
                                    // length.
                                    byte[] database = new byte[(int)(fs.Length - 1 + 1)];
                                    fs.Read(database, 0, database.Length);
                                    // Parse data
                                    colors = new Color[(int)(fs.Length / 4 - 1 + 1)];
                                    // Each step takes four bytes as alpha, red, green and blue,
                                    // the same order SavePalette writes them. For example, bytes 8
                                    // to 11 become colors[2].
                                    for (int i = 0; i <= database.Length - 1; i += 4)
                                    {
                                        colors[i / 4] = Color.FromArgb(database[i], database[i + 1], database[i + 2], database[i + 3]);
                                    }
                                    database = null;
                                }
                                else
                                {
                                    Interaction.MsgBox("Invalid color-palette file!", MsgBoxStyle.Exclamation);
                                }
                            }
                            catch (Exception ex)
                            {
                                Interaction.MsgBox("GetPalette():" + System.Environment.NewLine + ex.ToString(), MsgBoxStyle.Exclamation);
                            }
                            finally
                            {
                                if (fs != null)
                                {
                                    fs.Close();
                                    fs.Dispose();
                                    fs = null;
                                }
                            }
                        }
                        else
                        {
                            Interaction.MsgBox("Palette does not exist!", MsgBoxStyle.Exclamation);
                        }
                    }
                    else
                    {
                        Interaction.MsgBox("No palette name specified!", MsgBoxStyle.Exclamation);
                    }
                }
                else
                {
                    Interaction.MsgBox("Invalid folder!", MsgBoxStyle.Exclamation);
                }
            }
            else
            {
                Interaction.MsgBox("Invalid folder!", MsgBoxStyle.Exclamation);
            }

            return colors;
        }

        /// <summary>
        /// The array is only read, never reassigned. Null or empty input, a bad folder or an empty
        /// name are reported by message box and nothing is written. Any existing file with the same
        /// name is overwritten.
        /// </summary>
        public void SavePalette(ref Color[] colors)
        {   // Save specified color palette
            if (colors != null && colors.Length > 0)
            {
                if (GlobalFile.glbProject.Path != null)
                {
                    if (Directory.Exists(GlobalFile.glbProject.Path))
                    {
                        if (this._paletteName != null && this._paletteName != string.Empty)
                        {
                            string filePath = Path.Combine(GlobalFile.glbProject.Path, _paletteName);
                            FileStream fs = null;
                            try
                            {
                                // Create data to save
                                byte[] database = new byte[colors.Length * 4 - 1 + 1];
                                // Two colours give an 8-byte buffer: bytes 0 to 3 hold the first
                                // colour's A, R, G and B, and bytes 4 to 7 hold the second's.
                                for (int i = 0; i <= colors.Length - 1; i++)
                                {
                                    database[i * 4 + 0] = colors[i].A;
                                    database[i * 4 + 1] = colors[i].R;
                                    database[i * 4 + 2] = colors[i].G;
                                    database[i * 4 + 3] = colors[i].B;
                                }

                                // Save file
                                fs = new FileStream(filePath, FileMode.Create, FileAccess.Write, FileShare.None);
                                fs.Write(database, 0, database.Length);
                                database = null;
                            }
                            catch (Exception ex)
                            {
                                // Write errors are shown rather than thrown, so the caller cannot
                                // tell whether the save succeeded.
                                Interaction.MsgBox("SavePalette():" + System.Environment.NewLine + ex.ToString(), MsgBoxStyle.OkOnly);
                            }
                            finally
                            {
                                if (fs != null)
                                {
                                    fs.Close();
                                    fs.Dispose();
                                    fs = null;
                                }
                            }
                        }
                        else
                        {
                            Interaction.MsgBox("No palette name specified!", MsgBoxStyle.Exclamation);
                        }
                    }
                    else
                    {
                        Interaction.MsgBox("Invalid folder!", MsgBoxStyle.Exclamation);
                    }
                }
                else
                {
                    Interaction.MsgBox("Invalid folder!", MsgBoxStyle.Exclamation);
                }
            }
            else
            {
                Interaction.MsgBox("No palette specified!", MsgBoxStyle.Exclamation);
            }
        }
        #endregion
    }
}
