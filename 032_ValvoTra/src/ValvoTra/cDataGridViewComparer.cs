/*
 * Comparers used to sort DataGridView cells and rows. Cells are ordered by row, then by column.
 * Rows are ordered either by cells 0 and 1 with Visual Basic object comparison, or by one chosen
 * column read as integers.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Windows.Forms;
using Microsoft.VisualBasic.CompilerServices;

namespace ValvoTra
{
    /// <summary>
    /// Returns 1 for equal row and column indexes, so it never returns 0. A cell compared with
    /// itself counts as greater.
    /// </summary>
    public class cDataGridViewCellComparer : System.Collections.Generic.IComparer<DataGridViewCell>
    {
        public cDataGridViewCellComparer()
        {
        }
        public int Compare(DataGridViewCell x, DataGridViewCell y)
        {
            if (x.RowIndex < y.RowIndex)
                return -1;
            else if (x.RowIndex == y.RowIndex)
            {
                if (x.ColumnIndex < y.ColumnIndex)
                    return -1;
                else
                    return 1;
            }
            else
            {
                return 1;
            }
        }
    }

    /// <summary>
    /// Orders rows by cell 0, then by cell 1, using Visual Basic object comparison. Ties on both
    /// cells return 0.
    /// </summary>
    public class cDataGridViewRowComparer : IComparer
    {
        public cDataGridViewRowComparer()
        {
        }
        public int Compare(object x, object y)
        {
            DataGridViewRow row1 = (DataGridViewRow)x;
            DataGridViewRow row2 = (DataGridViewRow)y;
            // The false argument turns off text comparison, so string cells compare by binary
            // ordinal order and not by culture, ignoring case.
            if (Conversions.ToBoolean(Operators.ConditionalCompareObjectLess(row1.Cells[0].Value, row2.Cells[0].Value, false)))
                return -1;
            else if (Conversions.ToBoolean(Operators.ConditionalCompareObjectEqual(row1.Cells[0].Value, row2.Cells[0].Value, false)))
            {
                if (Conversions.ToBoolean(Operators.ConditionalCompareObjectLess(row1.Cells[1].Value, row2.Cells[1].Value, false)))
                    return -1;
                else if (Conversions.ToBoolean(Operators.ConditionalCompareObjectEqual(row1.Cells[1].Value, row2.Cells[1].Value, false)))
                    return 0;
                else
                    return 1;
            }
            else
                return 1;
        }
    }
    public class cDataGridViewRowComparer_String : System.Collections.IComparer
    {
        /// <summary>
        /// Index of the column whose values are compared, set once in the constructor.
        /// </summary>
        private int m_Collumn = 0;

        public int Compare(object x, object y)
        {
            try
            {
                DataGridViewRow row1 = (DataGridViewRow)x;
                DataGridViewRow row2 = (DataGridViewRow)y;

                int val0 = 0;
                int val1 = 0;
                // A value that Convert.ToInt32 cannot handle is treated as 0, and so is a bad
                // column index: "abc" against "5" compares 0 with 5 and returns -1.
                try
                {
                    val0 = Convert.ToInt32((row1.Cells[m_Collumn].Value));
                }
                catch (Exception)
                {
                }

                try
                {
                    val1 = Convert.ToInt32((row2.Cells[m_Collumn].Value));
                }
                catch (Exception)
                {
                }

                if (val0 == val1)
                    return 0;
                else if (val0 < val1)
                    return -1;
                else
                    return 1;
            }
            catch (Exception)
            {
                return 0;
            }
        }

        public cDataGridViewRowComparer_String(int clm)
        {
            m_Collumn = clm;
        }
    }
}
