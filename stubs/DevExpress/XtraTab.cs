// Stand-in for DevExpress (not served here): the tab control of 140_BelteRix's form, on the
// WinForms TabControl.
using System.ComponentModel;
using System.Windows.Forms;
using DevExpress.Utils;

namespace DevExpress.XtraTab
{
    public class XtraTabPage : TabPage
    {
        public PageAppearance Appearance { get; } = new PageAppearance();

        public class PageAppearance
        {
            public AppearanceObject Header { get; } = new AppearanceObject();
            public AppearanceObject HeaderActive { get; } = new AppearanceObject();
        }
    }

    public class XtraTabControl : TabControl, ISupportInitialize
    {
        public XtraTabPage SelectedTabPage
        {
            get { return SelectedTab as XtraTabPage; }
            set { SelectedTab = value; }
        }

        public void BeginInit() { }
        public void EndInit() { }
    }
}
