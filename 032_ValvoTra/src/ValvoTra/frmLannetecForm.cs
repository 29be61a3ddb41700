/*
 * A bare form whose constructor only calls InitializeComponent to build its controls.
 */
using System.Windows.Forms;

namespace ValvoTra
{
    public partial class frmLannetecForm : Form
    {
        public frmLannetecForm()
        {
            InitializeComponent();
        }
    }
}
