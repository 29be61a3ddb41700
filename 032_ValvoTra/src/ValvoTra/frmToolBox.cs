/*
 * Hosts a dockable toolbox of field types. On load it restores saved toolbox settings if the file
 * exists, translates every category, subcategory and item through the language table, and then
 * sets which items are enabled. A left double-click adds a field of the selected item's type to
 * the current picture. Selecting an item records its text, which other code reads through
 * getFieldType and clears with resetFieldType. Hiding or closing the panel unchecks the main
 * window's toolbox menu item.
 */
using System;
using System.IO;
using System.Windows.Forms;

using IP.Components;

using WeifenLuo.WinFormsUI.Docking;


using ValvoTra;

namespace ValvoTra
{
    public partial class frmToolBox : DockContent
    {
        /// <summary>
        /// Holds the text of the last item reported by SelectItem. It is cleared at the start of
        /// each double-click and by resetFieldType, so null means no pending selection.
        /// </summary>
        private string _selectedFieldType;

        public frmToolBox()
        {
            // These handlers are attached before InitializeComponent. The toolbox's own events are
            // wired by the Toolbox1 setter when the designer code assigns it.
            DockStateChanged += frmToolBox_DockStateChanged;
            Load += frmToolBox_Load;
            InitializeComponent();
            TabText = GlobalFile.Language.GetString("*Appearance_Toolbox");
            Icon = System.Drawing.Icon.FromHandle(My.Resources.Resources.wrench_16_16.GetHicon());
        }

        private void Toolbox1_Click(object sender, EventArgs e)
        {
        }

        private void frmToolBox_DockStateChanged(object sender, EventArgs e)
        {
            if (DockState == DockState.Hidden | DockState == DockState.Unknown)
            {
                // Keeps the menu checkmark in step with the panel once it is no longer shown.
                GlobalFile.frmMain0.AppearanceToolboxToolStripMenuItem.Checked = false;
            }
        }

        private void frmToolBox_Load(object sender, EventArgs e)
        {
            // Saved settings load before the flags below, so AllowDrop, CreateGeneralCategory and
            // ItemMenu end up as set here whatever the file holds.
            if (File.Exists(Path.Combine(GlobalFile.SysPath, "ToolboxSettings")))
                Toolbox1.Load(Path.Combine(GlobalFile.SysPath, "ToolboxSettings"));

            Toolbox1.AllowDrop = false;
            Toolbox1.CreateGeneralCategory = false;
            Toolbox1.ItemMenu = null;

            Toolbox1.showItemToolTips = GlobalFile.ShowToolTips;

            foreach (IP.Components.Toolbox.Tab cat in Toolbox1.Categories)
            {
                // Tag keeps the language key and Text receives the translation, so this lookup
                // gives the same result however often it runs.
                cat.Text = GlobalFile.Language.GetString(cat.Tag);

                foreach (IP.Components.Toolbox.Tab subCat in cat.Categories)
                {
                    subCat.Text = GlobalFile.Language.GetString(subCat.Tag);

                    foreach (IP.Components.Toolbox.Item item in subCat.Items)
                    {
                        item.Text = GlobalFile.Language.GetString(item.Tag);

                        // The tooltip is looked up with the same key as the text, replacing the
                        // separate tooltip keys set in the designer.
                        item.Tooltip = GlobalFile.Language.GetString(item.Tag);
                    }
                }

                foreach (IP.Components.Toolbox.Item item in cat.Items)
                {
                    item.Text = GlobalFile.Language.GetString(item.Tag);

                    item.Tooltip = GlobalFile.Language.GetString(item.Tag);
                }
            }
            // This must run after translation, because the mode check compares items by their
            // translated Text.
            setCALROZOMode(GlobalFile.glbProject.CALROZOVersion);
        }

        public void setCALROZOMode(CALROZO_Version calrozo)
        {
            foreach (IP.Components.Toolbox.Tab cat in Toolbox1.Categories)
            {
                foreach (IP.Components.Toolbox.Item item in cat.Items)
                {
                    var test = item.Text;

                    // Each comparison is against a translated string, matching item.Text as
                    // translated on load; every item directly in a category ends up enabled.
                    if (test == GlobalFile.Language.GetString("*field_type_linienschreiber") || test == GlobalFile.Language.GetString("*field_type_skala") || test == GlobalFile.Language.GetString("*field_type_dbdataprovider") || test == GlobalFile.Language.GetString("*field_type_logview"))
                    {
                        item.Enabled = true;
                    }
                    else if (test == GlobalFile.Language.GetString("*field_type_protokollblock"))
                    {
                        item.Enabled = true;
                    }
                    else
                    {
                        item.Enabled = true;
                    }

                }

                foreach (IP.Components.Toolbox.Tab subCat in cat.Categories)
                {
                    foreach (IP.Components.Toolbox.Item item in subCat.Items)
                    {
                        var test = item.Text;

                        // Inside subcategories only the protocol block item is disabled; every
                        // other item is enabled.
                        if (test == GlobalFile.Language.GetString("*field_type_protokollblock"))
                        {
                            item.Enabled = false;
                        }
                        else
                        {
                            item.Enabled = true;
                        }
                    }
                }
            }

            Toolbox1.Refresh();
        }

        private void Toolbox1_MouseDoubleClick(object sender, MouseEventArgs e)
        {
            _selectedFieldType = null;

            if (e.Button == MouseButtons.Left && Toolbox1.SelectedItem is not null)
            {
                if (GlobalFile.frmMain0.currentPicture is not null)
                {
                    // A field is added only while the current picture is docked or floating, not
                    // hidden or in an unknown state.
                    if (!(GlobalFile.frmMain0.currentPicture.DockState.Equals(DockState.Hidden) | GlobalFile.frmMain0.currentPicture.DockState.Equals(DockState.Unknown)))
                    {

                        // The field type is passed as the item's translated display text, not its
                        // Tag key.
                        GlobalFile.frmMain0.currentPicture.addNewField(Feld.ofType(Toolbox1.SelectedItem.Text));

                        // Gives focus back to the picture so the new field can be worked on at
                        // once.
                        GlobalFile.frmMain0.currentPicture.Activate();
                    }
                }
            }
        }

        public string getFieldType
        {
            get
            {
                return _selectedFieldType;
            }
        }

        public void resetFieldType()
        {
            _selectedFieldType = null;
        }

        private void Toolbox1_SelectItem(object sender, ItemSelectionEventArgs e)
        {
            _selectedFieldType = e.Item.Text;
        }
    }
}
