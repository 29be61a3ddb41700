/*
 * Lets the user pick a project folder, lists the database connections stored in that project's
 * DBConnections.xml and returns the chosen one in tDBCONN. On Load the form translates its texts,
 * restores its layout, fills the DBMS list, then fills cmbProject with projects from the current
 * project's parent folder and selects the current one. Selecting a project runs
 * cmbProject_SelectedIndexChanged, which reloads lstConnections. Selecting a list entry fills the
 * property fields and enables OK. Pressing OK copies the selected entry into tDBCONN, and the
 * dialog closes with OK.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;
using System.IO;
using System.Xml.Serialization;
using Global = Microsoft.VisualBasic.Interaction;
using System.Data; 

namespace ValvoTra 
{
    [Microsoft.VisualBasic.CompilerServices.DesignerGenerated]
    public partial class frmDBConnections_Import
    {

        /// <summary>
        /// Folder taken from cmbProject's text on each project selection; its DBConnections.xml is
        /// the file that gets read.
        /// </summary>
        private string srcProjectFolder;  // Zielprojekt
        private string tarProjectFolder;  // aktuelles Projekt
        private bool p_Changeflag= false;

        /// <summary>
        /// Stays null until a project with an existing DBConnections.xml is loaded. A later project
        /// without the file leaves this as the previous, now cleared list, so the list box ends up
        /// empty.
        /// </summary>
        private List<DBConnection> TempdbConnections = null;
        /// <summary>
        /// Read by the caller after the dialog returns OK. If no selection was copied, the caller
        /// gets the fresh default instance created here.
        /// </summary>
        public DBConnection tDBCONN = new DBConnection();

        /// <summary>
        /// Builds a project path from the dialog's folder and file name and adds it to cmbProject.
        /// Selecting that entry fires cmbProject_SelectedIndexChanged, which loads its connections.
        /// Add does not check for duplicates, so choosing the same project twice lists it twice.
        /// </summary>
        private void bntSelectProject_Click(object sender, EventArgs e)
        {
            frmProjektDialog frmProjects = new frmProjektDialog(DialogMode.CopyPicOrContainer);

            if (frmProjects.ShowDialog() == DialogResult.OK)
            {
                string tProject = System.IO.Path.Combine(frmProjects.FilePath, frmProjects.FileName);
                cmbProject.Items.Add(tProject);
                cmbProject.SelectedItem = tProject;                       // Zielprojekt
            }
        }

        private void frmDBConnections_Import_FormClosing(object sender, FormClosingEventArgs e) 
        {
            // Counterpart of the LoadFormState call in Load; both use the same empty key.
            GlobalFile.SaveFormState(this, "");
        }

        private void frmDBConnections_Import_Load(object sender, EventArgs e) 
        {
            this.Text = GlobalFile.Language.GetString(this.Text);

            // Texts are translated four levels deep: form, SplitContainer, its panels, then the
            // group boxes and the controls inside them. The property fields sit at the fourth
            // level, so any control nested deeper would keep its untranslated key.
            foreach (Control item in this.Controls)                                 // alle Controls der Form
            {
                item.Text = GlobalFile.Language.GetString(item.Text);
                foreach (Control item_1 in item.Controls)                           // alle Controls der GroupBoxen
                {
                    item_1.Text = GlobalFile.Language.GetString(item_1.Text);
                    foreach (Control item_2 in item_1.Controls)                     // alle Controls der GroupBoxen
                    {
                        item_2.Text = GlobalFile.Language.GetString(item_2.Text);
                        foreach (Control item_3 in item_2.Controls)                 // alle Controls der GroupBoxen
                        {
                            item_3.Text = GlobalFile.Language.GetString(item_3.Text);
                        }
                    }
                }
            }

            //----------------------- Layout laden ----------------------
            GlobalFile.LoadFormState(this, "");

            //----------------------- DBMS liste ----------------------
            initDBMSList();

            //----------------------- Projeckt liste ----------------------
            tarProjectFolder = GlobalFile.glbProject.Path;                                          // aktuelles Projekt
            // The parent folder of the current project is searched for sibling projects, e.g.
            // "C:\Proj\A" gives "C:\Proj"; a path without a separator makes LastIndexOf return -1
            // and Substring throw.
            string tmpPath = GlobalFile.glbProject.Path.Substring(0, GlobalFile.glbProject.Path.LastIndexOf(Path.DirectorySeparatorChar));
            cmbProject.Items.AddRange(GlobalFile.AddProjects(tmpPath, "DBConnections.xml"));
            // FindString does a case-insensitive prefix match and returns the first hit, or -1
            // when nothing matches. On a hit, the change of index loads the current project's
            // connections.
            cmbProject.SelectedIndex = cmbProject.FindString(GlobalFile.glbProject.Path);
        }

        /// <summary>
        /// Lade alle verfügbaren DBMS und trage sie in DBMS-Liste ein
        /// </summary>
        private void initDBMSList()
        {
            // A null or empty DBMS_List leaves cmbDBMS without items, and the later SelectedIndex
            // = 0 then throws inside the try block.
            if (DBConnection.DBMS_List != null && DBConnection.DBMS_List.Length > 0)
                cmbDBMS.Items.AddRange(DBConnection.DBMS_List);
        }

        private void cmbProject_SelectedIndexChanged(object sender, System.EventArgs e)       // Zielprojekt
        {
            // If the folder does not exist, nothing is reset, so the list and fields keep the
            // previous project's data.
            srcProjectFolder = cmbProject.Text;
            if (System.IO.Directory.Exists(srcProjectFolder))
            {
                if (TempdbConnections != null && TempdbConnections.Count > 0)
                    TempdbConnections.Clear();

                string DBConnectionsPath = null;
                try
                {
                    // alle DBConnections der Projekt durchsuchen
                    DBConnectionsPath = Path.Combine(srcProjectFolder, "DBConnections.xml");

                    if (File.Exists(DBConnectionsPath))
                    {
                        TempdbConnections = DBConnection.LoadConnections(DBConnectionsPath);
                    }

                    // initialisiere DBConnections-Liste und Properties
                    lstConnections.Items.Clear();
                    // The list is rebuilt with no selection, so OK stays disabled until an entry
                    // is picked again.
                    btnOK.Enabled = false;

                    txtName.Text = "";
                    // Throws ArgumentOutOfRangeException when cmbDBMS has no items; the catch
                    // below logs it and shows the message.
                    cmbDBMS.SelectedIndex = 0;
                    cmbServer.Text = "";
                    txtUser.Text = "";
                    txtPassword.Text = "";
                    txtDatabase.Text = "";
                    txtSchema.Text = "";
                    txtTable.Text = "";
                    txtParameter.Text = "";
                    txtSelectString.Text = "";

                    if (TempdbConnections != null && TempdbConnections.Count > 0)
                        foreach (DBConnection dbconn in TempdbConnections)
                            this.lstConnections.Items.Add(dbconn);
                }
                catch (Exception ex)
                {
                    // Load and reset errors are logged and shown without rethrowing, so the form
                    // may stay partly reset.
                    GlobalFile.WriteToErrorLog(ex.ToString());
                    Global.MsgBox(ex.Message, Microsoft.VisualBasic.MsgBoxStyle.Exclamation);
                }
                finally
                {
                    DBConnectionsPath = null;
                }

            }
        }

        public frmDBConnections_Import()
        {
            // The handlers are attached before InitializeComponent; Load only runs later, when the
            // form is shown.
            FormClosing += new FormClosingEventHandler(frmDBConnections_Import_FormClosing);
            Load += new EventHandler(frmDBConnections_Import_Load);
            InitializeComponent();
        }

        private void btnOK_Click(object sender, EventArgs e)
        {
            // The designer gives btnOK DialogResult.OK, so the dialog closes with OK after this
            // copy. OK is enabled only by a valid selection.
            if ((lstConnections.Items.Count > 0) && (lstConnections.SelectedIndex >= 0) && 
                 (lstConnections.Items[lstConnections.SelectedIndex] != null) && 
                 (lstConnections.Items[lstConnections.SelectedIndex] is DBConnection))
                tDBCONN = (DBConnection)lstConnections.Items[lstConnections.SelectedIndex];
        }

        private void lstConnections_SelectedIndexChanged(object sender, EventArgs e)
        {
            // The same guard as in btnOK_Click: a non-empty list, a valid index and an item that
            // is a DBConnection.
            if ((lstConnections.Items.Count > 0) && (lstConnections.SelectedIndex >= 0) && 
                 (lstConnections.Items[lstConnections.SelectedIndex] != null) && 
                 (lstConnections.Items[lstConnections.SelectedIndex] is DBConnection))
            {
                DBConnection dbconn = (DBConnection)lstConnections.Items[lstConnections.SelectedIndex];
                DBConnection conn = dbconn;

                txtName.Text = conn.Name;

                // Fixed indexes 0, 1 and 2 assume DBMS_List is ordered Firebird, SQL Server,
                // MySQL. Any other DBMS value keeps the previous combo selection.
                switch (conn.DBMS)
                {
                    case DBMS.Firebird:
                        cmbDBMS.SelectedIndex = 0;
                        break;
                    case DBMS.Microsoft_SQL_Server:
                        cmbDBMS.SelectedIndex = 1;
                        break;
                    case DBMS.MySQL:
                        cmbDBMS.SelectedIndex = 2;
                        break;
                }
                cmbServer.Text = conn.Server;
                txtUser.Text = conn.User;
                txtPassword.Text = conn.Password;
                txtDatabase.Text = conn.Database;
                txtSchema.Text = conn.Schema;
                txtTable.Text = conn.Table;
                txtParameter.Text = conn.Parameters;
                txtSelectString.Text = conn.SelectString;

                conn = null;

                // Schema is editable only for SQL Server connections. For every other DBMS the
                // field still shows the stored value but is disabled.
                if (dbconn.DBMS == DBMS.Microsoft_SQL_Server)
                {
                    lblSchema.Enabled = true;
                    txtSchema.Enabled = true;
                }
                else
                {
                    lblSchema.Enabled = false;
                    txtSchema.Enabled = false;
                }

                // Puts the connection name in the group title, e.g. a connection named Sales gives
                // the translated title followed by " [Sales]".
                grpProperties.Text = GlobalFile.Language.GetString("*frmDBConnections_grpProperties") + " [" + dbconn.Name + "]";

                dbconn = null;

                btnOK.Enabled = true;
            }

        }
    }
}
