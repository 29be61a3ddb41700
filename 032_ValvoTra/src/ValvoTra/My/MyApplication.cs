// My.Application and My.Computer of the VB "My" template (MyProject.Designer.cs), as the compiler would supply them.
namespace ValvoTra.My
{
    internal partial class MyApplication : global::Microsoft.VisualBasic.ApplicationServices.WindowsFormsApplicationBase
    {
    }

    internal partial class MyComputer : global::Microsoft.VisualBasic.Devices.Computer
    {
    }
}

namespace ValvoTra.My
{
    internal static partial class MyProject
    {
        internal sealed partial class MyForms
        {
            // Gibt die Instanz zurück oder legt eine neue an, wenn es keine gibt oder sie geschlossen ist.
            private static T Create__Instance__<T>(T Instance) where T : global::System.Windows.Forms.Form, new()
            {
                if (Instance == null || Instance.IsDisposed)
                {
                    return new T();
                }
                return Instance;
            }
        }
    }
}

namespace ValvoTra.My
{
    internal partial class MyApplication
    {
        // Einstieg des Programms: das Startfenster ruft GlobalFile.Main auf und schließt sich danach.
        [global::System.STAThread]
        internal static void Main(string[] args)
        {
            global::System.Windows.Forms.Application.EnableVisualStyles();
            global::System.Windows.Forms.Application.SetCompatibleTextRenderingDefault(false);
            global::System.Windows.Forms.Application.Run(new frmSplash());
        }
    }
}
