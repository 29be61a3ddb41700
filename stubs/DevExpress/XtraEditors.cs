// Stand-in for DevExpress (not served here): the colour editor and colour picker dialog that
// 140_BelteRix opens for an RGB service, on WinForms' ColorDialog.
using System;
using System.Drawing;
using System.Windows.Forms;

namespace DevExpress.XtraEditors
{
    public class ColorEdit : Control
    {
        public object EditValue { get; set; }
    }

    public class ColorPickEdit : ColorEdit
    {
        public Repository.RepositoryItemColorPickEdit Properties { get; }
        public ColorPickEdit() { Properties = new Repository.RepositoryItemColorPickEdit(this); }
    }
}

namespace DevExpress.XtraEditors.Repository
{
    public class RepositoryItemColorPickEdit : IDisposable
    {
        public ColorEdit OwnerEdit { get; }
        private int sperren;

        public RepositoryItemColorPickEdit(ColorEdit owner) { OwnerEdit = owner; }

        public void LockEventsCore() { sperren++; }
        public void ReleaseEventsCore(bool raise) { sperren--; }
        public void Dispose() { }
    }
}

namespace DevExpress.XtraEditors.ColorPick.Picker
{
    /// <summary>Shows the colour dialog for SelectedColor; OK keeps the chosen colour.</summary>
    public class FrmColorPicker : Form
    {
        public Color SelectedColor { get; set; }

        public FrmColorPicker(Repository.RepositoryItemColorPickEdit properties) { }

        public new DialogResult ShowDialog(IWin32Window owner)
        {
            using (var dialog = new ColorDialog { Color = SelectedColor, FullOpen = true })
            {
                DialogResult result = dialog.ShowDialog(owner);
                if (result == DialogResult.OK) SelectedColor = dialog.Color;
                return result;
            }
        }
    }
}
