/*
 * Event data that carries one Toolbox.Tab, set once in the constructor, which throws
 * ArgumentNullException on null so Tab is never null.
 */
using System;
using System.Diagnostics;

namespace IP.Components
{
    public class TabEventArgs : EventArgs
    {
        private Toolbox.Tab _tab;

        public TabEventArgs(Toolbox.Tab tab)
        {
            if (tab == null)
            {
                throw new ArgumentNullException("tab");
            }
            _tab = tab;
        }

        public Toolbox.Tab Tab
        {
            [DebuggerStepThrough()]
            get
            {
                return _tab;
            }
        }
    }
}
