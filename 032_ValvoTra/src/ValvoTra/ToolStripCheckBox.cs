/*
 * Wraps a WinForms CheckBox in a ToolStripControlHost so it can sit on a tool strip; getCheckBox
 * returns that hosted control.
 */
using System.Windows.Forms;

namespace ValvoTra
{
    public class ToolStripCheckBox : ToolStripControlHost
    {
        public ToolStripCheckBox() :
        base(new CheckBox())
        { }

        public CheckBox getCheckBox
        {
            get
            {
                return (CheckBox)Control;
            }

        }
    }
}
