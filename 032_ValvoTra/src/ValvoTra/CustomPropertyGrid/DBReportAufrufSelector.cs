/*
 * Modal editor that builds the call string of a Feld_DBReport: it reads the segment number and
 * display part from the object's current AufrufParameter and passes them to frmDBReportAufruf. On
 * OK it writes "/S=<segment>/A=D/<display>" for DBAuswahl 0 or the same with A=U otherwise, and on
 * cancel it returns the old value.
 */
using System;
using System.ComponentModel;
using System.Drawing.Design;
using System.Windows.Forms;

namespace ValvoTra.CustomPropertyGrid {

    /// <summary>
    /// Old PropertyGrid-Version
    /// </summary>
    public class DBReportAufrufSelector : UITypeEditor {



        public DBReportAufrufSelector()
        {
        }

        public override UITypeEditorEditStyle GetEditStyle(ITypeDescriptorContext context)
        {
            return UITypeEditorEditStyle.Modal;
        }

        public override object EditValue(ITypeDescriptorContext context, System.IServiceProvider provider, object value)
        {
            string retval = String.Empty;
            Feld_DBReport feat = (Feld_DBReport)((cPropertyDescriptorWrapper)context.Instance).Unwrap;

            string[] segments = null;
            char[] tmp0 = { '/', '=' };
            // Splitting on both '/' and '=' means '/S=3/A=D/X' yields '', 'S', '3', 'A', 'D', 'X',
            // so index 2 holds the segment number.
            if (feat.AufrufParameter != null) segments = feat.AufrufParameter.Split(tmp0);

            string darstellung = String.Empty;
            int segmentNr = 0;

            if (segments != null)
            {
                // With fewer than six pieces segmentNr stays 0; a non-numeric segment becomes 1,
                // and the display part is taken only when a seventh piece exists.
                if (segments.Length >= 6)
                {
                    if (!int.TryParse(segments[2], out segmentNr)) segmentNr = 1;
                    darstellung = segments.Length >= 7 ? segments[6] : String.Empty;
                }
                segments = null;
            }

            frmDBReportAufruf frm = new frmDBReportAufruf(segmentNr, darstellung);
            darstellung = null;

            if (frm.ShowDialog() == DialogResult.OK)
            {
                if (feat.DBAuswahl == 0) //Istwerten
                {
                    retval = "/S=" + frm.Segment + "/A=D/" + frm.Darstellung;
                }
                else //Archivdaten
                {
                    retval = "/S=" + frm.Segment + "/A=U/" + frm.Darstellung;
                }
            }
            else
            {
                return value;
            }
            feat = null;
            return retval;
        }

    }
}
