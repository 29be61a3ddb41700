/*
 * Orders ListView rows in ascending order. The primary key is the decimal in sub-item 7. Ties fall
 * back to the decimal in sub-item 2. Remaining ties fall back to the text of the first column.
 */
using System;
using System.Collections;
using System.Windows.Forms;
using Microsoft.VisualBasic;

namespace ValvoTra
{
    public class ListViewItemComparer : IComparer
    {

        public ListViewItemComparer()
        {
        }

        public int Compare(object x, object y)
        {
            ListViewItem LVIx = ((ListViewItem)x);
            ListViewItem LVIy = ((ListViewItem)y);
            decimal VarX;
            decimal VarY;
            decimal VarP;
            decimal VarS;
            try
            {
                // Parsing uses the current culture. Any exception becomes zero, including
                // unparseable text or a row with too few sub-items. So a row showing "n/a" sorts
                // exactly like one showing "0".
                VarX = decimal.Parse(LVIx.SubItems[7].Text);
            }
            catch (Exception)
            {
                VarX = 0m;
            }
            try
            {
                VarY = decimal.Parse(LVIy.SubItems[7].Text);
            }
            catch (Exception)
            {
                VarY = 0m;
            }
            // Only an exact decimal tie reaches the secondary key. For example, 1.50 and 1.5 count
            // as equal.
            if (decimal.Compare(VarX, VarY) == 0)
            {
                try
                {
                    VarP = decimal.Parse(LVIx.SubItems[2].Text);
                }
                catch (Exception)
                {
                    VarP = 0m;
                }
                try
                {
                    VarS = decimal.Parse(LVIy.SubItems[2].Text);
                }
                catch (Exception)
                {
                    VarS = 0m;
                }
                if (decimal.Compare(VarP, VarS) == 0)
                {
                    string VarTx = LVIx.SubItems[0].Text;
                    string VarTy = LVIy.SubItems[0].Text;
                    // The last tie-break is a culture-sensitive string comparison of the first
                    // column, so equal numbers still get a stable, readable order.
                    return string.Compare(VarTx, VarTy);
                }
                return decimal.Compare(VarP, VarS);
            }
            return decimal.Compare(VarX, VarY);
        }
    }
}
