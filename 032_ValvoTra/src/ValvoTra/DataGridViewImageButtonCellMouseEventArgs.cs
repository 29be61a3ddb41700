/*
 * Passes a cell mouse event on with an extra int saying which part of an image-button cell was
 * hit; every position and button value comes from the incoming event.
 */
using System.Windows.Forms;

namespace ValvoTra
{
    public partial class DataGridViewImageButtonCellMouseEventArgs : DataGridViewCellMouseEventArgs
    {
        // clickedObj: 0 der Knopf der Zelle, 1 das Bild.
        public DataGridViewImageButtonCellMouseEventArgs(DataGridViewCellMouseEventArgs e, int clickedObj)
            : base(e.ColumnIndex, e.RowIndex, e.X, e.Y, new MouseEventArgs(e.Button, e.Clicks, e.X, e.Y, e.Delta))
        {
            _clickedObj = clickedObj;
        }
    }
}
