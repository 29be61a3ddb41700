/*
 * Drop-down editor for a format string: EditValue lists the entries of
 * Feld_ProFormat.GetAllowedStrings in a 300-pixel ListBox. The selection handler closes the
 * drop-down and turns the picked entry into the new value, asking for a parameter where the entry
 * needs one. A null newValue after the drop-down means nothing was chosen, so the old value is
 * kept.
 */
using System;
using System.Windows.Forms.Design;
using System.ComponentModel;
using System.Drawing.Design;
using System.Windows.Forms;

namespace ValvoTra.CustomPropertyGrid
{

    /// <summary>
    /// Old PropertyGrid-Version
    /// </summary>
    public class VarStringSelector : UITypeEditor
    {
        /// <summary>
        /// Both fields are shared by EditValue and selectionChanged during one drop-down.
        /// </summary>
        private IWindowsFormsEditorService editorService;
        private string newValue;


        public VarStringSelector() : base()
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
            return false;
        }

        public override Object EditValue(ITypeDescriptorContext context, IServiceProvider provider, Object value)
        {
            ListBox chkList = new ListBox();
            chkList.Height = 300;
            chkList.Items.AddRange(Feld_ProFormat.GetAllowedStrings());
            chkList.SelectedIndexChanged += selectionChanged;

            editorService = (IWindowsFormsEditorService)provider.GetService(typeof(IWindowsFormsEditorService));
            newValue = null;
            editorService.DropDownControl(chkList);
            return newValue ?? value;
        }

        private void selectionChanged(System.Object sender, System.EventArgs e)
        {
            // The drop-down is closed before any parameter dialog opens.
            editorService.CloseDropDown();
            if (sender is ListBox)
            {
                string selItem = ((ListBox)sender).SelectedItem.ToString();
                // Entries containing "=x" and the localized ASCII and String entries need a
                // parameter; all others are taken verbatim.
                if (selItem.Contains("=x") || selItem == GlobalFile.Language.GetString("*ProFormat_ASCII") || selItem == GlobalFile.Language.GetString("*ProFormat_String"))
                {
                    // The font entry first offers frmFonts; picking a font keeps the entry's text
                    // up to and including '=' and appends the font name, and cancelling falls
                    // through to the generic parameter form.
                    if (selItem == GlobalFile.Language.GetString("*ProFormat_FN")) //Font
                    {
                        frmFonts frm = new frmFonts(1);
                        if (frm.ShowDialog() == DialogResult.OK)
                            newValue = selItem.Substring(0, selItem.IndexOf("=") + 1) + (frm.selectedFont.Name);
                        else
                        {
                            frmProFormatParameter frmpf = new frmProFormatParameter(selItem);
                            if (frmpf.ShowDialog() == DialogResult.OK)
                            {
                                if (selItem.Contains("="))
                                    newValue = selItem.Substring(0, selItem.IndexOf("=") + 1) + (frmpf.GetValue);
                                else
                                    newValue = frmpf.GetValue;
                            }
                        }
                    }
                    else
                    {
                        frmProFormatParameter frmpf = new frmProFormatParameter(selItem);
                        if (frmpf.ShowDialog() == DialogResult.OK)
                        {
                            // Example: entry "AB=x" with parameter 5 gives "AB=5"; an entry
                            // without '=' is replaced by the parameter alone; cancelling this form
                            // leaves newValue null.
                            if (selItem.Contains("="))
                                newValue = selItem.Substring(0, selItem.IndexOf("=") + 1) + (frmpf.GetValue);
                            else
                                newValue = frmpf.GetValue;
                        }
                    }
                }
                else
                {
                    newValue = selItem;
                }
            }
        }
    }


}
