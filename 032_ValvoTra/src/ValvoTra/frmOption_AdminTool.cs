/*
 * Wires the Load and FormClosing handlers before building the controls, so opening the form
 * translates its captions and restores saved state, and closing it saves that state.
 */
namespace ValvoTra
{
    public partial class frmOption_AdminTool
    {
        #region 

        public frmOption_AdminTool()
        {
            this.Load += frmOption_AdminTool_Load;
            this.FormClosing += frmOption_AdminTool_FormClosing;
            InitializeComponent();
        }
        #endregion
    }
}
