/*
 * Sorts ListViewItems by the text of one sub-item column, either as decimals or as plain strings.
 * Callers set Column and, if needed, Numeric (false by default) before handing the comparer to a
 * sort.
 */
using System;
using System.Collections;
using System.Windows.Forms;

namespace ValvoTra
{
	public class FBListViewItemComparer : IComparer
	{
		
		private int _Column;
		private bool _Numeric;

		public FBListViewItemComparer(int columnIndex)
		{
			_Numeric = false;
			Column = columnIndex;
		}

		public int Column
		{
			get
			{
				return _Column;
			}
			set
			{
				_Column = value;
			}
		}

		public bool Numeric
		{
			get
			{
				return _Numeric;
			}
			set
			{
				_Numeric = value;
			}
		}

		// Compare the strings in a column in numeric or non-numeric order.
		public int Compare(object x, object y)
		{
			ListViewItem item_x = (ListViewItem)x;
			ListViewItem item_y = (ListViewItem)y;

			if (Numeric) {
				// Compare numerically.
				decimal num_x, num_y;
				try {
					num_x = System.Convert.ToDecimal(item_x.SubItems[Column].Text);
				} catch (Exception ex) {
					// Text that fails to convert counts as 0, so "abc" sorts level with "0"; the
					// same holds for y below.
					num_x = 0;
				}
				try {
					num_y = System.Convert.ToDecimal(item_y.SubItems[Column].Text);
				} catch (Exception ex) {
					num_y = 0;
				}
				return System.Convert.ToInt32(decimal.Compare(num_x, num_y));
			} else {
				// Compare alphabetically.
				string str_x = item_x.SubItems[Column].Text;
				string str_y = item_y.SubItems[Column].Text;
				// This overload of string.Compare is culture-sensitive and case-sensitive.
				return System.Convert.ToInt32(string.Compare(str_x, str_y));
			}
		}
	}
}
