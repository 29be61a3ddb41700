/*
 * Modal editor that passes the edited Feld objects to frmFontSelection and shows that form
 * modally. With a multiple selection it unwraps every cPropertyDescriptorWrapper in the array,
 * otherwise only the single wrapped object.
 */
using System;
using System.ComponentModel;
using System.Drawing.Design;
using System.Collections.Generic;
using System.Collections;
using System.Windows.Forms;

namespace ValvoTra.CustomPropertyGrid {


    /// <summary>
    /// Old PropertyGrid-Version
    /// </summary>
    public class FontSelector : UITypeEditor {



        public FontSelector() : base()
        {
        }

        public override UITypeEditorEditStyle GetEditStyle(ITypeDescriptorContext context)
        {
            return UITypeEditorEditStyle.Modal;
        }

        public override object EditValue(ITypeDescriptorContext context, System.IServiceProvider provider, object value)
        {
            List<Feld> features;

            if (Microsoft.VisualBasic.Information.IsArray(context.Instance))
            {
                features = new List<Feld>();
                // context.Instance is an array of wrappers when several objects are selected in
                // the grid.
                foreach (cPropertyDescriptorWrapper f in (IEnumerable)context.Instance)
                    features.Add((Feld)f.Unwrap);

                frmFontSelection frmF = new frmFontSelection(features);
                frmF.ShowDialog();
                frmF.Dispose();
            }
            else
            {
                features = new List<Feld>();
                features.Add((Feld)((cPropertyDescriptorWrapper)context.Instance).Unwrap);
                frmFontSelection frm = new frmFontSelection(features);
                frm.ShowDialog();
                frm.Dispose();
                features = null;
            }
            // The dialog result is not inspected, and the grid always receives the literal "..."
            // as the new value.
            return "...";
        }
    }


}
