/*
 * Property-grid editor for a path-like value: EditValue opens a file dialog filtered to .exe,
 * .bat, .lnk and .pdf files and seeded with the current value. It returns the chosen path, cut to
 * at most 60 characters with a localized warning, and on cancel returns the previous value
 * unchanged.
 */
using System.Drawing.Design;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using System;
using System.Windows.Forms;

namespace ValvoTra.CustomPropertyGrid {
    public class AufrufLinkSelector : UITypeEditor {
        public AufrufLinkSelector() : base() {
        }

        public override UITypeEditorEditStyle GetEditStyle(System.ComponentModel.ITypeDescriptorContext context) {
            return UITypeEditorEditStyle.Modal;
        }

        public override object EditValue(System.ComponentModel.ITypeDescriptorContext context, IServiceProvider provider, Object value) {

            var dlg = new OpenFileDialog();
            dlg.Filter = "*exe, *.bat, *.lnk, *.pdf|*.exe;*.bat;*.lnk;*.pdf";
            if (value != null) { dlg.FileName = value.ToString(); }

            var res = dlg.ShowDialog();
            // FileName is read before Dispose so the result survives the dialog being released.
            var returnValue = dlg.FileName;
            dlg.Dispose();
            dlg = null;

            const int maxLength = 60;
            if (res == DialogResult.OK && returnValue != null) {
                // Example: a 75-character path keeps its first 60 characters, and the message has
                // its XXX placeholder replaced by 60.
                if (returnValue.Length > maxLength) {
                    returnValue = returnValue.Substring(0, maxLength);
                    Interaction.MsgBox(GlobalFile.Language.GetString("*MaximumPathSizeExceeded").Replace("XXX", maxLength.ToString()), MsgBoxStyle.Exclamation);
                }
                return returnValue;
            }
            return value;
        }
    }

}
