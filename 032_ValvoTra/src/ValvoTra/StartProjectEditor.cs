using System;
using System.Drawing.Design;
using ValvoTra.CustomPropertyGrid;
using System.ComponentModel.Design;

namespace ValvoTra
{
    /// <summary>
    /// Modal editor that opens the project dialog for CALROZOSettings.StartProject.
    /// </summary>
    public class StartProjectEditor : UITypeEditor
    {
        public StartProjectEditor() { }

        public override UITypeEditorEditStyle GetEditStyle(System.ComponentModel.ITypeDescriptorContext context)
        {
            return UITypeEditorEditStyle.Modal;
        }

        public override Object EditValue(System.ComponentModel.ITypeDescriptorContext context, IServiceProvider provider, Object value)
        {
            // Only CALROZOSettings wrapped by the custom property grid gets the dialog. Any other
            // instance gets its value back unchanged.
            if (context.Instance is cPropertyDescriptorWrapper)
                if (((cPropertyDescriptorWrapper)context.Instance).Unwrap is CALROZOSettings)
                {
                    frmProjektDialog dlgProj = new frmProjektDialog(DialogMode.SelectStartProject);
                    // On Cancel the old value is returned and the global paths stay untouched.
                    if (dlgProj.ShowDialog() == System.Windows.Forms.DialogResult.OK)
                    {
                        // The global start project path gets the full FilePath and the paths are
                        // refreshed. The property itself stores only the FileName.
                        GlobalFile.startProjectPath = dlgProj.FilePath;
                        GlobalFile.updatePaths();
                        return dlgProj.FileName;
                    }
                }
            return value;
        }
    }
}
