/*
 * Modal property-grid editor that opens frmBildaufruf with the current value as text, with its
 * right edge at the mouse pointer and its top at the pointer's height, and returns the form's
 * Aufruf on OK or the old value otherwise.
 */
using System;
using System.ComponentModel;
using System.Drawing.Design;
using System.Windows.Forms;

namespace ValvoTra.CustomPropertyGrid {

    /// <summary>
    /// Old PropertyGrid-Version
    /// </summary>
    public class BildAufrufSelector : UITypeEditor {

        public BildAufrufSelector()
        {
        }

        public override UITypeEditorEditStyle GetEditStyle(ITypeDescriptorContext context)
        {
            return UITypeEditorEditStyle.Modal;
        }

        public override object EditValue(ITypeDescriptorContext context, System.IServiceProvider provider, object value)
        {
            // Null becomes an empty string before ToString.
            if (value == null) value = String.Empty;

            frmBildaufruf frm = new frmBildaufruf(value.ToString());
            frm.Left = Cursor.Position.X - frm.Width;
            frm.Top = Cursor.Position.Y;

            if (frm.ShowDialog() == DialogResult.OK)
            {
                return frm.Aufruf;
            }
            else
                return value;
        }

    }
}
