/*
 * Event data that carries one selected Toolbox.Item; the constructor rejects null, so handlers can
 * read Item without checking.
 */
using System;
using System.Diagnostics;

namespace IP.Components
{
    public class ItemSelectionEventArgs : EventArgs
    {
        private Toolbox.Item _item;
        public ItemSelectionEventArgs(Toolbox.Item item)
        {
            if (item == null)
                throw new ArgumentNullException("item");

            _item = item;
        }

        public Toolbox.Item Item
        {
            [DebuggerStepThrough()]
            get { return _item; }
        }
    }
}
