/*
 * Modal editor for a symbol number that encodes column times 100 plus row: EditValue decodes the
 * current number and lets frmSymbolManager preselect that cell. After OK it builds the symbol file
 * path from the chosen column and row. It then pushes that path into each selected object of a
 * supported kind through late-bound symbolloaded and symbolname properties. It returns the
 * re-encoded number, -1 if either part is negative, or the old value on cancel.
 */
using System;
using System.ComponentModel;
using System.Drawing.Design;
using System.IO;
using System.Windows.Forms;
using System.Collections;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;

namespace ValvoTra.CustomPropertyGrid {

    /// <summary>
    /// Old PropertyGrid-Version
    /// </summary>
    public class SymbolSelector : UITypeEditor {


        public SymbolSelector()
        {
        }

        /// <summary>
        /// To specify the style of editor used, 
        /// override the GetEditStyle method.
        /// </summary>
        public override UITypeEditorEditStyle GetEditStyle(ITypeDescriptorContext context)
        {
            return UITypeEditorEditStyle.Modal;
        }

        /// <summary>
        /// This method is called when it is time to display the UI used to edit the Symbols.
        /// </summary>
        /// <param name="context">Provides the calling context.</param>
        /// <param name="provider">Service provider mechanism.</param>
        /// <param name="value">The instance of the type being edited.</param>
        public override object EditValue(ITypeDescriptorContext context, IServiceProvider provider, object value)
        {
            int spalte = -1;
            int zeile = -1;
            int intvalue = Conversions.ToInteger(value);

            // Example: 1203 decodes to column 12 and row 3; a negative value leaves both at -1.
            if (intvalue >= 0)
            {
                spalte = intvalue / 100;
                zeile = intvalue % 100;
            }

            frmSymbolManager frm = new frmSymbolManager(true, spalte, zeile);

            if (frm.ShowDialog() == DialogResult.OK)
            {
                spalte = frm.selectedsymbol.X;
                zeile = frm.selectedsymbol.Y;

                //get the seleced features. its either context.instance, or context.instance[]
                object[] selectedfeats;
                // With a multiple selection context.Instance is an object array of
                // cPropertyDescriptorWrapper, and each is unwrapped to the edited object.
                if (Information.IsArray(context.Instance))
                {
                    ArrayList list = new ArrayList();
                    object[] instancelist = (object[])context.Instance;
                    for (int i = 0; i <= instancelist.Length - 1; i++)
                    {
                        list.Add(((cPropertyDescriptorWrapper)instancelist[i]).Unwrap);
                    }
                    selectedfeats = list.ToArray();
                }
                else
                    selectedfeats = new object[] { ((cPropertyDescriptorWrapper)context.Instance).Unwrap };

                //get the filepath
                string filepath = GlobalFile.SymbolPath + Strings.Right("00" + spalte.ToString(), 2) + "\\" + Strings.Right("00" + zeile.ToString(), 2);
                // Extensions are tried in the order .bmp, .png, .wmf; once one is appended, later
                // checks test the extended name such as 07.bmp.png, and with no match the path
                // stays without an extension.
                if (File.Exists(filepath + ".bmp")) filepath += ".bmp";
                if (File.Exists(filepath + ".png")) filepath += ".png";
                if (File.Exists(filepath + ".wmf")) filepath += ".wmf";

                //get the right Property and set the new symbol
                foreach (object feat in selectedfeats)
                {
                    if (feat == null) continue;
                    if (feat is Feld_KreisZeiger)
                    {
                        // symbolloaded is reset to false, then slot 0 of the indexed symbolname
                        // property receives the path.
                        NewLateBinding.LateSet(feat, null, "symbolloaded", new object[] { false }, null, null);
                        NewLateBinding.LateSet(feat, null, "symbolname", new object[] { 0, filepath }, null, null);
                    }
                    else if (feat is Feld_LinienDiagramm)
                    {
                        NewLateBinding.LateSet(feat, null, "symbolloaded", new object[] { false }, null, null);
                        NewLateBinding.LateSet(feat, null, "symbolname", new object[] { 0, filepath }, null, null);
                    }
                    else if (feat is Skala)
                    {
                        NewLateBinding.LateSet(feat, null, "symbolloaded", new object[] { false }, null, null);
                        // A Skala has two symbol slots: BackGroundSymbol writes slot 0 and
                        // CurrentValueSymbol slot 1; for any other property only symbolloaded is
                        // reset.
                        switch (context.PropertyDescriptor.Name)
                        {
                            case "BackGroundSymbol":
                                NewLateBinding.LateSet(feat, null, "symbolname", new object[] { 0, filepath }, null, null);
                                break;
                            case "CurrentValueSymbol":
                                NewLateBinding.LateSet(feat, null, "symbolname", new object[] { 1, filepath }, null, null);
                                break;
                        }

                    }
                }

                // Re-encoding: column 5 and row 7 format to "0507", which converts to 507 and
                // decodes back to the same pair.
                if (spalte >= 0 & zeile >= 0)
                    return Conversions.ToInteger(Strings.Format(spalte, "00") + Strings.Format(zeile, "00"));
                else
                    return -1;
            }
            else
                return value;
        }

    }
}
