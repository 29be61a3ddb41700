/*
 * Drop-down editor for a line-width index: EditValue lists three localized width names in a
 * ListBox inside the editor service's drop-down. The selection handler stores the picked index and
 * closes the drop-down, which lets EditValue return it. PaintValue draws a horizontal black line
 * whose thickness follows the same index.
 */
using System;
using System.ComponentModel;
using System.Windows.Forms.Design;
using System.Windows.Forms;
using System.Drawing.Design;
using System.Drawing;

namespace ValvoTra.CustomPropertyGrid
{

    /// <summary>
    /// Old PropertyGrid-Version
    /// </summary>
    public class LinienBreiteSelector : UITypeEditor
    {
        /// <summary>
        /// editorService and tmp are shared by EditValue and selectionChanged while one drop-down
        /// is open.
        /// </summary>
        private IWindowsFormsEditorService editorService;
        private int tmp;


        public LinienBreiteSelector() : base()
        {
        }

        public override UITypeEditorEditStyle GetEditStyle(ITypeDescriptorContext context)
        {
            return UITypeEditorEditStyle.DropDown;
        }

        public override bool IsDropDownResizable
        {
            get { return true; }
        }

        public override bool GetPaintValueSupported(ITypeDescriptorContext context)
        {
            return true;
        }

        public override void PaintValue(System.Drawing.Design.PaintValueEventArgs e)
        {
            if (e.Value == null)
                return;

            Pen p = new Pen(Color.Black);
            // Index 0 draws 1 pixel wide, 1 draws 2 pixels, and every other value 3 pixels.
            switch (Microsoft.VisualBasic.CompilerServices.Conversions.ToInteger(e.Value))
            {
                case 0: //normal
                    p.Width = 1f;
                    break;
                case 1: //mittel
                    p.Width = 2.0f;
                    break;
                default: //breit
                    p.Width = 3.0f;
                    break;
            }
            // The line runs across the cell at its vertical middle: for Top 2 and Height 15, 7.5
            // rounds to 8 and y is 10.
            e.Graphics.DrawLine(p, e.Bounds.Left, e.Bounds.Top + (int)Math.Round(e.Bounds.Height / 2d), e.Bounds.Right - 1, e.Bounds.Top + (int)Math.Round(e.Bounds.Height / 2d));
        }

        public override Object EditValue(ITypeDescriptorContext context, IServiceProvider provider, Object value)
        {
            ListBox chkList = new ListBox();

            string[] tmp = { GlobalFile.Language.GetString("*Linienbreite_normal"), GlobalFile.Language.GetString("*Linienbreite_mittel"), GlobalFile.Language.GetString("*Linienbreite_breit") };
            chkList.Items.AddRange(tmp);
            chkList.SelectedIndexChanged += selectionChanged;

            editorService = (IWindowsFormsEditorService)provider.GetService(typeof(IWindowsFormsEditorService));
            // The local array named tmp hides the field, hence this.tmp; -1 marks that nothing was
            // picked.
            this.tmp = -1;
            editorService.DropDownControl(chkList);
            // If the drop-down closes without a pick, the current value is kept.
            return this.tmp < 0 ? value : this.tmp;
        }

        private void selectionChanged(System.Object sender, System.EventArgs e)
        {
            if (sender is ListBox)
            {
                tmp = ((ListBox)sender).SelectedIndex;
                editorService.CloseDropDown();
            }
        }
    }


}
