/*
 * Drop-down editor for a line-style index with four choices: EditValue lists localized names for
 * solid, long-dash, short-dash and mixed lines. The selection handler records the picked index and
 * closes the drop-down so EditValue can return it. PaintValue sketches each style as black
 * segments across the cell's vertical middle, using half and quarter widths of the cell to place
 * the gaps.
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
    /// old PropertyGrid-Version
    /// </summary>
    public class LinienTypSelector : UITypeEditor
    {
        /// <summary>
        /// Both fields are shared by EditValue and selectionChanged during one open drop-down;
        /// newValue -1 means no pick.
        /// </summary>
        private IWindowsFormsEditorService editorService;
        private int newValue;

        public LinienTypSelector() : base()
        {
        }

        public override bool IsDropDownResizable
        {
            get { return true; }
        }

        public override UITypeEditorEditStyle GetEditStyle(ITypeDescriptorContext context)
        {
            return System.Drawing.Design.UITypeEditorEditStyle.DropDown;
        }

        public override bool GetPaintValueSupported(ITypeDescriptorContext context)
        {
            return true;
        }

        public override void PaintValue(System.Drawing.Design.PaintValueEventArgs e)
        {
            if (e.Value == null)
                return;

            // Only boxed Int32 values are drawn; other types leave the cell empty.
            if (!(e.Value is System.Int32))
                return;

            switch (Microsoft.VisualBasic.CompilerServices.Conversions.ToInteger(e.Value))
            {
                case 0: //durchgezogen
                    // Index 0 is one unbroken line from the left edge to Right - 1.
                    e.Graphics.DrawLine(Pens.Black, e.Bounds.Left, e.Bounds.Top + (int)Math.Round(e.Bounds.Height / 2d), e.Bounds.Right - 1, e.Bounds.Top + (int)Math.Round(e.Bounds.Height / 2d));
                    break;
                // Two dashes split at the middle: for Left 0 and Width 20 the half is 10, giving
                // segments 0 to 9 and 12 to 19.
                case 1: //große Linie
                    e.Graphics.DrawLine(Pens.Black, e.Bounds.Left, e.Bounds.Top + (int)Math.Round(e.Bounds.Height / 2d), e.Bounds.Left + (int)Math.Round(e.Bounds.Width / 2d) - 1, e.Bounds.Top + (int)Math.Round(e.Bounds.Height / 2d));
                    e.Graphics.DrawLine(Pens.Black, e.Bounds.Left + (int)Math.Round(e.Bounds.Width / 2d) + 2, e.Bounds.Top + (int)Math.Round(e.Bounds.Height / 2d), e.Bounds.Right - 1, e.Bounds.Top + (int)Math.Round(e.Bounds.Height / 2d));
                    break;
                // Four dashes at the quarter points with 2-pixel gaps: for Width 20 (quarter 5,
                // half 10) the segments are 0-4, 6-9, 11-14 and 16-19.
                case 2: //kleine Linie
                    e.Graphics.DrawLine(Pens.Black, e.Bounds.Left, e.Bounds.Top + (int)Math.Round(e.Bounds.Height / 2d), e.Bounds.Left + (int)Math.Round(e.Bounds.Width / 4d) - 1, e.Bounds.Top + (int)Math.Round(e.Bounds.Height / 2d));
                    e.Graphics.DrawLine(Pens.Black, e.Bounds.Left + (int)Math.Round(e.Bounds.Width / 4d) + 1, e.Bounds.Top + (int)Math.Round(e.Bounds.Height / 2d), e.Bounds.Left + (int)Math.Round(e.Bounds.Width / 2d) - 1, e.Bounds.Top + (int)Math.Round(e.Bounds.Height / 2d));
                    e.Graphics.DrawLine(Pens.Black, e.Bounds.Left + (int)Math.Round(e.Bounds.Width / 2d) + 1, e.Bounds.Top + (int)Math.Round(e.Bounds.Height / 2d), e.Bounds.Right - (int)Math.Round(e.Bounds.Width / 4d) - 1, e.Bounds.Top + (int)Math.Round(e.Bounds.Height / 2d));
                    e.Graphics.DrawLine(Pens.Black, e.Bounds.Right - (int)Math.Round(e.Bounds.Width / 4d) + 1, e.Bounds.Top + (int)Math.Round(e.Bounds.Height / 2d), e.Bounds.Right - 1, e.Bounds.Top + (int)Math.Round(e.Bounds.Height / 2d));
                    break;
                // Any other index draws a long middle dash between two short ones: for Width 20
                // this gives 0-4, 6-14 and 16-19.
                default: //gemischte Linie
                    e.Graphics.DrawLine(Pens.Black, e.Bounds.Left, e.Bounds.Top + (int)Math.Round(e.Bounds.Height / 2d), e.Bounds.Left + (int)Math.Round(e.Bounds.Width / 4d) - 1, e.Bounds.Top + (int)Math.Round(e.Bounds.Height / 2d));
                    e.Graphics.DrawLine(Pens.Black, e.Bounds.Left + (int)Math.Round(e.Bounds.Width / 4d) + 1, e.Bounds.Top + (int)Math.Round(e.Bounds.Height / 2d), e.Bounds.Right - (int)Math.Round(e.Bounds.Width / 4d) - 1, e.Bounds.Top + (int)Math.Round(e.Bounds.Height / 2d));
                    e.Graphics.DrawLine(Pens.Black, e.Bounds.Right - (int)Math.Round(e.Bounds.Width / 4d) + 1, e.Bounds.Top + (int)Math.Round(e.Bounds.Height / 2d), e.Bounds.Right - 1, e.Bounds.Top + (int)Math.Round(e.Bounds.Height / 2d));
                    break;
            }
        }

        public override Object EditValue(ITypeDescriptorContext context, IServiceProvider provider, Object value)
        {
            ListBox chkList = new ListBox();

            string[] tmp = { GlobalFile.Language.GetString("*Linientyp_durchgezogen"), GlobalFile.Language.GetString("*Linientyp_großeLinien"), GlobalFile.Language.GetString("*Linientyp_kleineLinien"), GlobalFile.Language.GetString("*Linientyp_gemischt") };
            chkList.Items.AddRange(tmp);
            // The index of the chosen entry becomes the value, so the list order must match the
            // cases in PaintValue: 0 solid, 1 long dashes, 2 short dashes, 3 mixed.
            chkList.SelectedIndexChanged += selectionChanged;

            editorService = (IWindowsFormsEditorService)provider.GetService(typeof(IWindowsFormsEditorService));
            newValue = -1;
            // DropDownControl blocks until CloseDropDown is called from the handler or the
            // drop-down is dismissed.
            editorService.DropDownControl(chkList);
            // If the drop-down closes without a pick, the current value is kept.
            return newValue < 0 ? value : newValue;
        }

        private void selectionChanged(System.Object sender, System.EventArgs e)
        {
            if (sender is ListBox)
            {
                newValue = ((ListBox)sender).SelectedIndex;
                editorService.CloseDropDown();
            }
        }
    }


}
