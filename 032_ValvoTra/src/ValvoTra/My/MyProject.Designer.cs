using Microsoft.VisualBasic.CompilerServices;
using System.Runtime.CompilerServices;
namespace ValvoTra.My
{
    [StandardModule]
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("MyTemplate", "8.0.0.0")]
    [global::Microsoft.VisualBasic.HideModuleName]
    internal static partial class MyProject
    {
        private readonly static global::ValvoTra.My.MyProject.ThreadSafeObjectProvider<global::ValvoTra.My.MyComputer> m_ComputerObjectProvider = new global::ValvoTra.My.MyProject.ThreadSafeObjectProvider<global::ValvoTra.My.MyComputer>();

        private readonly static global::ValvoTra.My.MyProject.ThreadSafeObjectProvider<global::ValvoTra.My.MyApplication> m_AppObjectProvider = new global::ValvoTra.My.MyProject.ThreadSafeObjectProvider<global::ValvoTra.My.MyApplication>();

        private readonly static global::ValvoTra.My.MyProject.ThreadSafeObjectProvider<global::Microsoft.VisualBasic.ApplicationServices.User> m_UserObjectProvider = new global::ValvoTra.My.MyProject.ThreadSafeObjectProvider<global::Microsoft.VisualBasic.ApplicationServices.User>();

        [global::System.ComponentModel.Design.HelpKeyword("My.Computer")]
        internal static global::ValvoTra.My.MyComputer Computer
        {
            [global::System.Diagnostics.DebuggerHidden()]
            get
            {
                return m_ComputerObjectProvider.GetInstance;
            }
        }
        [global::System.ComponentModel.Design.HelpKeyword("My.Application")]
        internal static global::ValvoTra.My.MyApplication Application
        {
            [global::System.Diagnostics.DebuggerHidden()]
            get
            {
                return m_AppObjectProvider.GetInstance;
            }
        }
        [global::System.ComponentModel.Design.HelpKeyword("My.User")]
        internal static global::Microsoft.VisualBasic.ApplicationServices.User User
        {
            [global::System.Diagnostics.DebuggerHidden()]
            get
            {
                return m_UserObjectProvider.GetInstance;
            }
        }

        private static global::ValvoTra.My.MyProject.ThreadSafeObjectProvider<MyForms> m_MyFormsObjectProvider = new global::ValvoTra.My.MyProject.ThreadSafeObjectProvider<MyForms>();
        [global::System.ComponentModel.Design.HelpKeyword("My.Forms")]
        internal static MyForms Forms
        {
            [global::System.Diagnostics.DebuggerHidden()]
            get
            {
                return m_MyFormsObjectProvider.GetInstance;
            }
        }

        private readonly static global::ValvoTra.My.MyProject.ThreadSafeObjectProvider<MyWebServices> m_MyWebServicesObjectProvider = new global::ValvoTra.My.MyProject.ThreadSafeObjectProvider<MyWebServices>();

        [global::System.ComponentModel.Design.HelpKeyword("My.WebServices")]
        internal static MyWebServices WebServices
        {
            [global::System.Diagnostics.DebuggerHidden()]
            get
            {
                return m_MyWebServicesObjectProvider.GetInstance;
            }
        }
        [global::System.ComponentModel.EditorBrowsableAttribute(global::System.ComponentModel.EditorBrowsableState.Never)]
        [global::Microsoft.VisualBasic.MyGroupCollection("System.Windows.Forms.Form", "Create__Instance__", "Dispose__Instance__", "My.MyProject.Forms")]
        internal sealed partial class MyForms
        {
            public Frm_CodeSys_TextImport m_Frm_CodeSys_TextImport;
            public frm_FB_EDITOR m_frm_FB_EDITOR;
            public frm_FB_EDITOR_NEU_Anlegen m_frm_FB_EDITOR_NEU_Anlegen;
            public frm_FB_Import m_frm_FB_Import;
            public frm_FontChange m_frm_FontChange;
            public frm_ProjectTreeview m_frm_ProjectTreeview;
            public frm_Report_Browser m_frm_Report_Browser;
            public Frm_S7_TextImport m_Frm_S7_TextImport;
            public frm_SNMP_Browser m_frm_SNMP_Browser;
            public frm_SNMP_TRAPServer_Properties m_frm_SNMP_TRAPServer_Properties;
            public frm_textimport_knx m_frm_textimport_knx;
            public frmAbout m_frmAbout;
            public frmBACnet_ITEM_LIST m_frmBACnet_ITEM_LIST;
            public frmBeckHoff_TwinCat_ITEM_LIST m_frmBeckHoff_TwinCat_ITEM_LIST;
            public frmBerechtigungen m_frmBerechtigungen;
            public FrmBild m_FrmBild;
            public frmCheckProject m_frmCheckProject;
            public frmCountFields m_frmCountFields;
            public frmDBConnections m_frmDBConnections;
            public frmDBConnections_Import m_frmDBConnections_Import;
            public frmDBReportAufruf m_frmDBReportAufruf;
            public frmDeletePictures m_frmDeletePictures;
            public frmDoppelteFeldnummern m_frmDoppelteFeldnummern;
            public frmEditorSettings m_frmEditorSettings;
            public frmFeldExplorer m_frmFeldExplorer;
            public frmFeldNamenAendern m_frmFeldNamenAendern;
            public frmFieldMove m_frmFieldMove;
            public frmGestures m_frmGestures;
            public frmGetFromDevice m_frmGetFromDevice;
            public frmGruppeVDF_eingeben m_frmGruppeVDF_eingeben;
            public frmImportGroup m_frmImportGroup;
            public frmInvalidFontList m_frmInvalidFontList;
            public frmKanal_Querverweis m_frmKanal_Querverweis;
            public frmKanalBrowser m_frmKanalBrowser;
            public frmKanäle m_frmKanäle;
            public frmListe m_frmListe;
            public frmMain m_frmMain;
            public frmMakroOptions m_frmMakroOptions;
            public frmMeldetexte m_frmMeldetexte;
            public frmMovePV m_frmMovePV;
            public frmNetworkDeviceList m_frmNetworkDeviceList;
            public frmOnlineTexte m_frmOnlineTexte;
            public frmOPC_ITEM_LIST m_frmOPC_ITEM_LIST;
            public frmOPC_ITEM_LIST_old m_frmOPC_ITEM_LIST_old;
            public frmOPC_Server_LIST m_frmOPC_Server_LIST;
            public frmOption_AdminTool m_frmOption_AdminTool;
            public frmOption_DBHeaders m_frmOption_DBHeaders;
            public frmOption_HTML m_frmOption_HTML;
            public frmOption_MeldeStatistik m_frmOption_MeldeStatistik;
            public frmOption_MeldeSystem m_frmOption_MeldeSystem;
            public frmOption_NewsManager m_frmOption_NewsManager;
            public frmOption_Protokoll m_frmOption_Protokoll;
            public frmOption_Recipe m_frmOption_Recipe;
            public frmPasswortEingabe m_frmPasswortEingabe;
            public frmPictureListe m_frmPictureListe;
            public frmPicturePreview m_frmPicturePreview;
            public frmPictureWizard m_frmPictureWizard;
            public frmPrint m_frmPrint;
            public frmProjectChangeLog m_frmProjectChangeLog;
            public frmProjectWizard m_frmProjectWizard;
            public frmProjektEigenschaften m_frmProjektEigenschaften;
            public frmProperties m_frmProperties;
            public frmPVQuerVerweis m_frmPVQuerVerweis;
            public frmPwdCheck m_frmPwdCheck;
            public frmRListe m_frmRListe;
            public frmSearchField m_frmSearchField;
            public frmSelectDBField m_frmSelectDBField;
            public frmSendToDevice m_frmSendToDevice;
            public frmSnmpKonfigurator m_frmSnmpKonfigurator;
            public frmSpeechKonfigurator m_frmSpeechKonfigurator;
            public frmSplash m_frmSplash;
            public frmSplashScreen m_frmSplashScreen;
            public frmSprachenKopieren m_frmSprachenKopieren;
            public frmStringsAendernIndiziert m_frmStringsAendernIndiziert;
            public frmSymbolPreview m_frmSymbolPreview;
            public frmSysInfo m_frmSysInfo;
            public frmTest m_frmTest;
            public frmToolBox m_frmToolBox;
            public frmTransmission m_frmTransmission;
            public frmUpdate m_frmUpdate;
            public frmVariablenWizard m_frmVariablenWizard;
            public frmVDF_Vorgabe m_frmVDF_Vorgabe;
            public frmVDFGruppe m_frmVDFGruppe;
            public frmWhiteListCheck m_frmWhiteListCheck;
            public frmWhitelistEditor m_frmWhitelistEditor;
            public SCRIPT_FRM m_SCRIPT_FRM;
            public SCRIPT_FRM_FindReplace m_SCRIPT_FRM_FindReplace;
            public Script_frm_GlobalNamenListe m_Script_frm_GlobalNamenListe;
            public SCRIPT_FRM_LOAD m_SCRIPT_FRM_LOAD;
            public SCRIPT_FRM_Report m_SCRIPT_FRM_Report;
            public SCRIPT_FRM_SCRIPT_CLIENT m_SCRIPT_FRM_SCRIPT_CLIENT;
            public SCRIPT_FRM_VDF_BEDINGUNG m_SCRIPT_FRM_VDF_BEDINGUNG;

            [global::System.Diagnostics.DebuggerHidden()]
            public Frm_CodeSys_TextImport Frm_CodeSys_TextImport
            {
                get
                {
                    this.m_Frm_CodeSys_TextImport = Create__Instance__(this.m_Frm_CodeSys_TextImport);
                    return this.m_Frm_CodeSys_TextImport;
                }
                set
                {
                    if (ReferenceEquals(value, this.m_Frm_CodeSys_TextImport))
                        return;
                    if (value != null)
                        throw new global::System.ArgumentException("Property can only be set to Nothing");
                    this.Dispose__Instance__(ref this.m_Frm_CodeSys_TextImport);
                }
            }
            [global::System.Diagnostics.DebuggerHidden()]
            private void Dispose__Instance__<T>(ref T instance)
                where T : global::System.Windows.Forms.Form
            {
                instance.Dispose();
                instance = null;
            }

            [global::System.Diagnostics.DebuggerHidden()]
            [global::System.ComponentModel.EditorBrowsableAttribute(global::System.ComponentModel.EditorBrowsableState.Never)]
            public MyForms()
                : base()
            {
            }

            [global::System.ComponentModel.EditorBrowsableAttribute(global::System.ComponentModel.EditorBrowsableState.Never)]
            public override bool Equals(object o)
            {
                return base.Equals(RuntimeHelpers.GetObjectValue(o));
            }

            [global::System.ComponentModel.EditorBrowsableAttribute(global::System.ComponentModel.EditorBrowsableState.Never)]
            public override int GetHashCode()
            {
                return base.GetHashCode();
            }
            [global::System.ComponentModel.EditorBrowsableAttribute(global::System.ComponentModel.EditorBrowsableState.Never)]
            internal new System.Type GetType()
            {
                return typeof(MyProject.MyForms);
            }
            [global::System.ComponentModel.EditorBrowsableAttribute(global::System.ComponentModel.EditorBrowsableState.Never)]
            public override string ToString()
            {
                return base.ToString();
            }

            public frm_FB_EDITOR frm_FB_EDITOR
            {
                [global::System.Diagnostics.DebuggerHidden()]
                get
                {
                    this.m_frm_FB_EDITOR = Create__Instance__(this.m_frm_FB_EDITOR);
                    return this.m_frm_FB_EDITOR;
                }
                [global::System.Diagnostics.DebuggerHidden()]
                set
                {
                    if (ReferenceEquals(value, this.m_frm_FB_EDITOR))
                        return;
                    if (value != null)
                        throw new global::System.ArgumentException("Property can only be set to Nothing");
                    this.Dispose__Instance__(ref this.m_frm_FB_EDITOR);
                }
            }

            public frm_FB_EDITOR_NEU_Anlegen frm_FB_EDITOR_NEU_Anlegen
            {
                [global::System.Diagnostics.DebuggerHidden()]
                get
                {
                    this.m_frm_FB_EDITOR_NEU_Anlegen = Create__Instance__(this.m_frm_FB_EDITOR_NEU_Anlegen);
                    return this.m_frm_FB_EDITOR_NEU_Anlegen;
                }
                [global::System.Diagnostics.DebuggerHidden()]
                set
                {
                    if (ReferenceEquals(value, this.m_frm_FB_EDITOR_NEU_Anlegen))
                        return;
                    if (value != null)
                        throw new global::System.ArgumentException("Property can only be set to Nothing");
                    this.Dispose__Instance__(ref this.m_frm_FB_EDITOR_NEU_Anlegen);
                }
            }

            public frm_FB_Import frm_FB_Import
            {
                [global::System.Diagnostics.DebuggerHidden()]
                get
                {
                    this.m_frm_FB_Import = Create__Instance__(this.m_frm_FB_Import);
                    return this.m_frm_FB_Import;
                }
                [global::System.Diagnostics.DebuggerHidden()]
                set
                {
                    if (ReferenceEquals(value, this.m_frm_FB_Import))
                        return;
                    if (value != null)
                        throw new global::System.ArgumentException("Property can only be set to Nothing");
                    this.Dispose__Instance__(ref this.m_frm_FB_Import);
                }
            }

            public frm_FontChange frm_FontChange
            {
                [global::System.Diagnostics.DebuggerHidden()]
                get
                {
                    this.m_frm_FontChange = Create__Instance__(this.m_frm_FontChange);
                    return this.m_frm_FontChange;
                }
                [global::System.Diagnostics.DebuggerHidden()]
                set
                {
                    if (ReferenceEquals(value, this.m_frm_FontChange))
                        return;
                    if (value != null)
                        throw new global::System.ArgumentException("Property can only be set to Nothing");
                    this.Dispose__Instance__(ref this.m_frm_FontChange);
                }
            }

            public frm_ProjectTreeview frm_ProjectTreeview
            {
                [global::System.Diagnostics.DebuggerHidden()]
                get
                {
                    this.m_frm_ProjectTreeview = Create__Instance__(this.m_frm_ProjectTreeview);
                    return this.m_frm_ProjectTreeview;
                }
                [global::System.Diagnostics.DebuggerHidden()]
                set
                {
                    if (ReferenceEquals(value, this.m_frm_ProjectTreeview))
                        return;
                    if (value != null)
                        throw new global::System.ArgumentException("Property can only be set to Nothing");
                    this.Dispose__Instance__(ref this.m_frm_ProjectTreeview);
                }
            }

            public frm_Report_Browser frm_Report_Browser
            {
                [global::System.Diagnostics.DebuggerHidden()]
                get
                {
                    this.m_frm_Report_Browser = Create__Instance__(this.m_frm_Report_Browser);
                    return this.m_frm_Report_Browser;
                }
                [global::System.Diagnostics.DebuggerHidden()]
                set
                {
                    if (ReferenceEquals(value, this.m_frm_Report_Browser))
                        return;
                    if (value != null)
                        throw new global::System.ArgumentException("Property can only be set to Nothing");
                    this.Dispose__Instance__(ref this.m_frm_Report_Browser);
                }
            }

            public Frm_S7_TextImport Frm_S7_TextImport
            {
                [global::System.Diagnostics.DebuggerHidden()]
                get
                {
                    this.m_Frm_S7_TextImport = Create__Instance__(this.m_Frm_S7_TextImport);
                    return this.m_Frm_S7_TextImport;
                }
                [global::System.Diagnostics.DebuggerHidden()]
                set
                {
                    if (ReferenceEquals(value, this.m_Frm_S7_TextImport))
                        return;
                    if (value != null)
                        throw new global::System.ArgumentException("Property can only be set to Nothing");
                    this.Dispose__Instance__(ref this.m_Frm_S7_TextImport);
                }
            }

            public frm_SNMP_Browser frm_SNMP_Browser
            {
                [global::System.Diagnostics.DebuggerHidden()]
                get
                {
                    this.m_frm_SNMP_Browser = Create__Instance__(this.m_frm_SNMP_Browser);
                    return this.m_frm_SNMP_Browser;
                }
                [global::System.Diagnostics.DebuggerHidden()]
                set
                {
                    if (ReferenceEquals(value, this.m_frm_SNMP_Browser))
                        return;
                    if (value != null)
                        throw new global::System.ArgumentException("Property can only be set to Nothing");
                    this.Dispose__Instance__(ref this.m_frm_SNMP_Browser);
                }
            }

            public frm_SNMP_TRAPServer_Properties frm_SNMP_TRAPServer_Properties
            {
                [global::System.Diagnostics.DebuggerHidden()]
                get
                {
                    this.m_frm_SNMP_TRAPServer_Properties = Create__Instance__(this.m_frm_SNMP_TRAPServer_Properties);
                    return this.m_frm_SNMP_TRAPServer_Properties;
                }
                [global::System.Diagnostics.DebuggerHidden()]
                set
                {
                    if (ReferenceEquals(value, this.m_frm_SNMP_TRAPServer_Properties))
                        return;
                    if (value != null)
                        throw new global::System.ArgumentException("Property can only be set to Nothing");
                    this.Dispose__Instance__(ref this.m_frm_SNMP_TRAPServer_Properties);
                }
            }

            public frm_textimport_knx frm_textimport_knx
            {
                [global::System.Diagnostics.DebuggerHidden()]
                get
                {
                    this.m_frm_textimport_knx = Create__Instance__(this.m_frm_textimport_knx);
                    return this.m_frm_textimport_knx;
                }
                [global::System.Diagnostics.DebuggerHidden()]
                set
                {
                    if (ReferenceEquals(value, this.m_frm_textimport_knx))
                        return;
                    if (value != null)
                        throw new global::System.ArgumentException("Property can only be set to Nothing");
                    this.Dispose__Instance__(ref this.m_frm_textimport_knx);
                }
            }

            public frmAbout frmAbout
            {
                [global::System.Diagnostics.DebuggerHidden()]
                get
                {
                    this.m_frmAbout = Create__Instance__(this.m_frmAbout);
                    return this.m_frmAbout;
                }
                [global::System.Diagnostics.DebuggerHidden()]
                set
                {
                    if (ReferenceEquals(value, this.m_frmAbout))
                        return;
                    if (value != null)
                        throw new global::System.ArgumentException("Property can only be set to Nothing");
                    this.Dispose__Instance__(ref this.m_frmAbout);
                }
            }

            public frmBACnet_ITEM_LIST frmBACnet_ITEM_LIST
            {
                [global::System.Diagnostics.DebuggerHidden()]
                get
                {
                    this.m_frmBACnet_ITEM_LIST = Create__Instance__(this.m_frmBACnet_ITEM_LIST);
                    return this.m_frmBACnet_ITEM_LIST;
                }
                [global::System.Diagnostics.DebuggerHidden()]
                set
                {
                    if (ReferenceEquals(value, this.m_frmBACnet_ITEM_LIST))
                        return;
                    if (value != null)
                        throw new global::System.ArgumentException("Property can only be set to Nothing");
                    this.Dispose__Instance__(ref this.m_frmBACnet_ITEM_LIST);
                }
            }

            public frmBeckHoff_TwinCat_ITEM_LIST frmBeckHoff_TwinCat_ITEM_LIST
            {
                [global::System.Diagnostics.DebuggerHidden()]
                get
                {
                    this.m_frmBeckHoff_TwinCat_ITEM_LIST = Create__Instance__(this.m_frmBeckHoff_TwinCat_ITEM_LIST);
                    return this.m_frmBeckHoff_TwinCat_ITEM_LIST;
                }
                [global::System.Diagnostics.DebuggerHidden()]
                set
                {
                    if (ReferenceEquals(value, this.m_frmBeckHoff_TwinCat_ITEM_LIST))
                        return;
                    if (value != null)
                        throw new global::System.ArgumentException("Property can only be set to Nothing");
                    this.Dispose__Instance__(ref this.m_frmBeckHoff_TwinCat_ITEM_LIST);
                }
            }

            public frmBerechtigungen frmBerechtigungen
            {
                [global::System.Diagnostics.DebuggerHidden()]
                get
                {
                    this.m_frmBerechtigungen = Create__Instance__(this.m_frmBerechtigungen);
                    return this.m_frmBerechtigungen;
                }
                [global::System.Diagnostics.DebuggerHidden()]
                set
                {
                    if (ReferenceEquals(value, this.m_frmBerechtigungen))
                        return;
                    if (value != null)
                        throw new global::System.ArgumentException("Property can only be set to Nothing");
                    this.Dispose__Instance__(ref this.m_frmBerechtigungen);
                }
            }

            public FrmBild FrmBild
            {
                [global::System.Diagnostics.DebuggerHidden()]
                get
                {
                    this.m_FrmBild = Create__Instance__(this.m_FrmBild);
                    return this.m_FrmBild;
                }
                [global::System.Diagnostics.DebuggerHidden()]
                set
                {
                    if (ReferenceEquals(value, this.m_FrmBild))
                        return;
                    if (value != null)
                        throw new global::System.ArgumentException("Property can only be set to Nothing");
                    this.Dispose__Instance__(ref this.m_FrmBild);
                }
            }

            public frmCheckProject frmCheckProject
            {
                [global::System.Diagnostics.DebuggerHidden()]
                get
                {
                    this.m_frmCheckProject = Create__Instance__(this.m_frmCheckProject);
                    return this.m_frmCheckProject;
                }
                [global::System.Diagnostics.DebuggerHidden()]
                set
                {
                    if (ReferenceEquals(value, this.m_frmCheckProject))
                        return;
                    if (value != null)
                        throw new global::System.ArgumentException("Property can only be set to Nothing");
                    this.Dispose__Instance__(ref this.m_frmCheckProject);
                }
            }

            public frmCountFields frmCountFields
            {
                [global::System.Diagnostics.DebuggerHidden()]
                get
                {
                    this.m_frmCountFields = Create__Instance__(this.m_frmCountFields);
                    return this.m_frmCountFields;
                }
                [global::System.Diagnostics.DebuggerHidden()]
                set
                {
                    if (ReferenceEquals(value, this.m_frmCountFields))
                        return;
                    if (value != null)
                        throw new global::System.ArgumentException("Property can only be set to Nothing");
                    this.Dispose__Instance__(ref this.m_frmCountFields);
                }
            }

            public frmDBConnections frmDBConnections
            {
                [global::System.Diagnostics.DebuggerHidden()]
                get
                {
                    this.m_frmDBConnections = Create__Instance__(this.m_frmDBConnections);
                    return this.m_frmDBConnections;
                }
                [global::System.Diagnostics.DebuggerHidden()]
                set
                {
                    if (ReferenceEquals(value, this.m_frmDBConnections))
                        return;
                    if (value != null)
                        throw new global::System.ArgumentException("Property can only be set to Nothing");
                    this.Dispose__Instance__(ref this.m_frmDBConnections);
                }
            }

            public frmDBConnections_Import frmDBConnections_Import
            {
                [global::System.Diagnostics.DebuggerHidden()]
                get
                {
                    this.m_frmDBConnections_Import = Create__Instance__(this.m_frmDBConnections_Import);
                    return this.m_frmDBConnections_Import;
                }
                [global::System.Diagnostics.DebuggerHidden()]
                set
                {
                    if (ReferenceEquals(value, this.m_frmDBConnections_Import))
                        return;
                    if (value != null)
                        throw new global::System.ArgumentException("Property can only be set to Nothing");
                    this.Dispose__Instance__(ref this.m_frmDBConnections_Import);
                }
            }

            public frmDBReportAufruf frmDBReportAufruf
            {
                [global::System.Diagnostics.DebuggerHidden()]
                get
                {
                    this.m_frmDBReportAufruf = Create__Instance__(this.m_frmDBReportAufruf);
                    return this.m_frmDBReportAufruf;
                }
                [global::System.Diagnostics.DebuggerHidden()]
                set
                {
                    if (ReferenceEquals(value, this.m_frmDBReportAufruf))
                        return;
                    if (value != null)
                        throw new global::System.ArgumentException("Property can only be set to Nothing");
                    this.Dispose__Instance__(ref this.m_frmDBReportAufruf);
                }
            }

            public frmDeletePictures frmDeletePictures
            {
                [global::System.Diagnostics.DebuggerHidden()]
                get
                {
                    this.m_frmDeletePictures = Create__Instance__(this.m_frmDeletePictures);
                    return this.m_frmDeletePictures;
                }
                [global::System.Diagnostics.DebuggerHidden()]
                set
                {
                    if (ReferenceEquals(value, this.m_frmDeletePictures))
                        return;
                    if (value != null)
                        throw new global::System.ArgumentException("Property can only be set to Nothing");
                    this.Dispose__Instance__(ref this.m_frmDeletePictures);
                }
            }

            public frmDoppelteFeldnummern frmDoppelteFeldnummern
            {
                [global::System.Diagnostics.DebuggerHidden()]
                get
                {
                    this.m_frmDoppelteFeldnummern = Create__Instance__(this.m_frmDoppelteFeldnummern);
                    return this.m_frmDoppelteFeldnummern;
                }
                [global::System.Diagnostics.DebuggerHidden()]
                set
                {
                    if (ReferenceEquals(value, this.m_frmDoppelteFeldnummern))
                        return;
                    if (value != null)
                        throw new global::System.ArgumentException("Property can only be set to Nothing");
                    this.Dispose__Instance__(ref this.m_frmDoppelteFeldnummern);
                }
            }

            public frmEditorSettings frmEditorSettings
            {
                [global::System.Diagnostics.DebuggerHidden()]
                get
                {
                    this.m_frmEditorSettings = Create__Instance__(this.m_frmEditorSettings);
                    return this.m_frmEditorSettings;
                }
                [global::System.Diagnostics.DebuggerHidden()]
                set
                {
                    if (ReferenceEquals(value, this.m_frmEditorSettings))
                        return;
                    if (value != null)
                        throw new global::System.ArgumentException("Property can only be set to Nothing");
                    this.Dispose__Instance__(ref this.m_frmEditorSettings);
                }
            }

            public frmFeldExplorer frmFeldExplorer
            {
                [global::System.Diagnostics.DebuggerHidden()]
                get
                {
                    this.m_frmFeldExplorer = Create__Instance__(this.m_frmFeldExplorer);
                    return this.m_frmFeldExplorer;
                }
                [global::System.Diagnostics.DebuggerHidden()]
                set
                {
                    if (ReferenceEquals(value, this.m_frmFeldExplorer))
                        return;
                    if (value != null)
                        throw new global::System.ArgumentException("Property can only be set to Nothing");
                    this.Dispose__Instance__(ref this.m_frmFeldExplorer);
                }
            }

            public frmFeldNamenAendern frmFeldNamenAendern
            {
                [global::System.Diagnostics.DebuggerHidden()]
                get
                {
                    this.m_frmFeldNamenAendern = Create__Instance__(this.m_frmFeldNamenAendern);
                    return this.m_frmFeldNamenAendern;
                }
                [global::System.Diagnostics.DebuggerHidden()]
                set
                {
                    if (ReferenceEquals(value, this.m_frmFeldNamenAendern))
                        return;
                    if (value != null)
                        throw new global::System.ArgumentException("Property can only be set to Nothing");
                    this.Dispose__Instance__(ref this.m_frmFeldNamenAendern);
                }
            }

            public frmFieldMove frmFieldMove
            {
                [global::System.Diagnostics.DebuggerHidden()]
                get
                {
                    this.m_frmFieldMove = Create__Instance__(this.m_frmFieldMove);
                    return this.m_frmFieldMove;
                }
                [global::System.Diagnostics.DebuggerHidden()]
                set
                {
                    if (ReferenceEquals(value, this.m_frmFieldMove))
                        return;
                    if (value != null)
                        throw new global::System.ArgumentException("Property can only be set to Nothing");
                    this.Dispose__Instance__(ref this.m_frmFieldMove);
                }
            }

            public frmGestures frmGestures
            {
                [global::System.Diagnostics.DebuggerHidden()]
                get
                {
                    this.m_frmGestures = Create__Instance__(this.m_frmGestures);
                    return this.m_frmGestures;
                }
                [global::System.Diagnostics.DebuggerHidden()]
                set
                {
                    if (ReferenceEquals(value, this.m_frmGestures))
                        return;
                    if (value != null)
                        throw new global::System.ArgumentException("Property can only be set to Nothing");
                    this.Dispose__Instance__(ref this.m_frmGestures);
                }
            }

            public frmGetFromDevice frmGetFromDevice
            {
                [global::System.Diagnostics.DebuggerHidden()]
                get
                {
                    this.m_frmGetFromDevice = Create__Instance__(this.m_frmGetFromDevice);
                    return this.m_frmGetFromDevice;
                }
                [global::System.Diagnostics.DebuggerHidden()]
                set
                {
                    if (ReferenceEquals(value, this.m_frmGetFromDevice))
                        return;
                    if (value != null)
                        throw new global::System.ArgumentException("Property can only be set to Nothing");
                    this.Dispose__Instance__(ref this.m_frmGetFromDevice);
                }
            }

            public frmGruppeVDF_eingeben frmGruppeVDF_eingeben
            {
                [global::System.Diagnostics.DebuggerHidden()]
                get
                {
                    this.m_frmGruppeVDF_eingeben = Create__Instance__(this.m_frmGruppeVDF_eingeben);
                    return this.m_frmGruppeVDF_eingeben;
                }
                [global::System.Diagnostics.DebuggerHidden()]
                set
                {
                    if (ReferenceEquals(value, this.m_frmGruppeVDF_eingeben))
                        return;
                    if (value != null)
                        throw new global::System.ArgumentException("Property can only be set to Nothing");
                    this.Dispose__Instance__(ref this.m_frmGruppeVDF_eingeben);
                }
            }

            public frmImportGroup frmImportGroup
            {
                [global::System.Diagnostics.DebuggerHidden()]
                get
                {
                    this.m_frmImportGroup = Create__Instance__(this.m_frmImportGroup);
                    return this.m_frmImportGroup;
                }
                [global::System.Diagnostics.DebuggerHidden()]
                set
                {
                    if (ReferenceEquals(value, this.m_frmImportGroup))
                        return;
                    if (value != null)
                        throw new global::System.ArgumentException("Property can only be set to Nothing");
                    this.Dispose__Instance__(ref this.m_frmImportGroup);
                }
            }

            public frmInvalidFontList frmInvalidFontList
            {
                [global::System.Diagnostics.DebuggerHidden()]
                get
                {
                    this.m_frmInvalidFontList = Create__Instance__(this.m_frmInvalidFontList);
                    return this.m_frmInvalidFontList;
                }
                [global::System.Diagnostics.DebuggerHidden()]
                set
                {
                    if (ReferenceEquals(value, this.m_frmInvalidFontList))
                        return;
                    if (value != null)
                        throw new global::System.ArgumentException("Property can only be set to Nothing");
                    this.Dispose__Instance__(ref this.m_frmInvalidFontList);
                }
            }

            public frmKanal_Querverweis frmKanal_Querverweis
            {
                [global::System.Diagnostics.DebuggerHidden()]
                get
                {
                    this.m_frmKanal_Querverweis = Create__Instance__(this.m_frmKanal_Querverweis);
                    return this.m_frmKanal_Querverweis;
                }
                [global::System.Diagnostics.DebuggerHidden()]
                set
                {
                    if (ReferenceEquals(value, this.m_frmKanal_Querverweis))
                        return;
                    if (value != null)
                        throw new global::System.ArgumentException("Property can only be set to Nothing");
                    this.Dispose__Instance__(ref this.m_frmKanal_Querverweis);
                }
            }

            public frmKanalBrowser frmKanalBrowser
            {
                [global::System.Diagnostics.DebuggerHidden()]
                get
                {
                    this.m_frmKanalBrowser = Create__Instance__(this.m_frmKanalBrowser);
                    return this.m_frmKanalBrowser;
                }
                [global::System.Diagnostics.DebuggerHidden()]
                set
                {
                    if (ReferenceEquals(value, this.m_frmKanalBrowser))
                        return;
                    if (value != null)
                        throw new global::System.ArgumentException("Property can only be set to Nothing");
                    this.Dispose__Instance__(ref this.m_frmKanalBrowser);
                }
            }

            public frmKanäle frmKanäle
            {
                [global::System.Diagnostics.DebuggerHidden()]
                get
                {
                    this.m_frmKanäle = Create__Instance__(this.m_frmKanäle);
                    return this.m_frmKanäle;
                }
                [global::System.Diagnostics.DebuggerHidden()]
                set
                {
                    if (ReferenceEquals(value, this.m_frmKanäle))
                        return;
                    if (value != null)
                        throw new global::System.ArgumentException("Property can only be set to Nothing");
                    this.Dispose__Instance__(ref this.m_frmKanäle);
                }
            }

            public frmListe frmListe
            {
                [global::System.Diagnostics.DebuggerHidden()]
                get
                {
                    this.m_frmListe = Create__Instance__(this.m_frmListe);
                    return this.m_frmListe;
                }
                [global::System.Diagnostics.DebuggerHidden()]
                set
                {
                    if (ReferenceEquals(value, this.m_frmListe))
                        return;
                    if (value != null)
                        throw new global::System.ArgumentException("Property can only be set to Nothing");
                    this.Dispose__Instance__(ref this.m_frmListe);
                }
            }

            public frmMain frmMain
            {
                [global::System.Diagnostics.DebuggerHidden()]
                get
                {
                    this.m_frmMain = Create__Instance__(this.m_frmMain);
                    return this.m_frmMain;
                }
                [global::System.Diagnostics.DebuggerHidden()]
                set
                {
                    if (ReferenceEquals(value, this.m_frmMain))
                        return;
                    if (value != null)
                        throw new global::System.ArgumentException("Property can only be set to Nothing");
                    this.Dispose__Instance__(ref this.m_frmMain);
                }
            }

            public frmMakroOptions frmMakroOptions
            {
                [global::System.Diagnostics.DebuggerHidden()]
                get
                {
                    this.m_frmMakroOptions = Create__Instance__(this.m_frmMakroOptions);
                    return this.m_frmMakroOptions;
                }
                [global::System.Diagnostics.DebuggerHidden()]
                set
                {
                    if (ReferenceEquals(value, this.m_frmMakroOptions))
                        return;
                    if (value != null)
                        throw new global::System.ArgumentException("Property can only be set to Nothing");
                    this.Dispose__Instance__(ref this.m_frmMakroOptions);
                }
            }

            public frmMeldetexte frmMeldetexte
            {
                [global::System.Diagnostics.DebuggerHidden()]
                get
                {
                    this.m_frmMeldetexte = Create__Instance__(this.m_frmMeldetexte);
                    return this.m_frmMeldetexte;
                }
                [global::System.Diagnostics.DebuggerHidden()]
                set
                {
                    if (ReferenceEquals(value, this.m_frmMeldetexte))
                        return;
                    if (value != null)
                        throw new global::System.ArgumentException("Property can only be set to Nothing");
                    this.Dispose__Instance__(ref this.m_frmMeldetexte);
                }
            }

            public frmMovePV frmMovePV
            {
                [global::System.Diagnostics.DebuggerHidden()]
                get
                {
                    this.m_frmMovePV = Create__Instance__(this.m_frmMovePV);
                    return this.m_frmMovePV;
                }
                [global::System.Diagnostics.DebuggerHidden()]
                set
                {
                    if (ReferenceEquals(value, this.m_frmMovePV))
                        return;
                    if (value != null)
                        throw new global::System.ArgumentException("Property can only be set to Nothing");
                    this.Dispose__Instance__(ref this.m_frmMovePV);
                }
            }

            public frmNetworkDeviceList frmNetworkDeviceList
            {
                [global::System.Diagnostics.DebuggerHidden()]
                get
                {
                    this.m_frmNetworkDeviceList = Create__Instance__(this.m_frmNetworkDeviceList);
                    return this.m_frmNetworkDeviceList;
                }
                [global::System.Diagnostics.DebuggerHidden()]
                set
                {
                    if (ReferenceEquals(value, this.m_frmNetworkDeviceList))
                        return;
                    if (value != null)
                        throw new global::System.ArgumentException("Property can only be set to Nothing");
                    this.Dispose__Instance__(ref this.m_frmNetworkDeviceList);
                }
            }

            public frmOnlineTexte frmOnlineTexte
            {
                [global::System.Diagnostics.DebuggerHidden()]
                get
                {
                    this.m_frmOnlineTexte = Create__Instance__(this.m_frmOnlineTexte);
                    return this.m_frmOnlineTexte;
                }
                [global::System.Diagnostics.DebuggerHidden()]
                set
                {
                    if (ReferenceEquals(value, this.m_frmOnlineTexte))
                        return;
                    if (value != null)
                        throw new global::System.ArgumentException("Property can only be set to Nothing");
                    this.Dispose__Instance__(ref this.m_frmOnlineTexte);
                }
            }

            public frmOPC_ITEM_LIST frmOPC_ITEM_LIST
            {
                [global::System.Diagnostics.DebuggerHidden()]
                get
                {
                    this.m_frmOPC_ITEM_LIST = Create__Instance__(this.m_frmOPC_ITEM_LIST);
                    return this.m_frmOPC_ITEM_LIST;
                }
                [global::System.Diagnostics.DebuggerHidden()]
                set
                {
                    if (ReferenceEquals(value, this.m_frmOPC_ITEM_LIST))
                        return;
                    if (value != null)
                        throw new global::System.ArgumentException("Property can only be set to Nothing");
                    this.Dispose__Instance__(ref this.m_frmOPC_ITEM_LIST);
                }
            }

            public frmOPC_ITEM_LIST_old frmOPC_ITEM_LIST_old
            {
                [global::System.Diagnostics.DebuggerHidden()]
                get
                {
                    this.m_frmOPC_ITEM_LIST_old = Create__Instance__(this.m_frmOPC_ITEM_LIST_old);
                    return this.m_frmOPC_ITEM_LIST_old;
                }
                [global::System.Diagnostics.DebuggerHidden()]
                set
                {
                    if (ReferenceEquals(value, this.m_frmOPC_ITEM_LIST_old))
                        return;
                    if (value != null)
                        throw new global::System.ArgumentException("Property can only be set to Nothing");
                    this.Dispose__Instance__(ref this.m_frmOPC_ITEM_LIST_old);
                }
            }

            public frmOPC_Server_LIST frmOPC_Server_LIST
            {
                [global::System.Diagnostics.DebuggerHidden()]
                get
                {
                    this.m_frmOPC_Server_LIST = Create__Instance__(this.m_frmOPC_Server_LIST);
                    return this.m_frmOPC_Server_LIST;
                }
                [global::System.Diagnostics.DebuggerHidden()]
                set
                {
                    if (ReferenceEquals(value, this.m_frmOPC_Server_LIST))
                        return;
                    if (value != null)
                        throw new global::System.ArgumentException("Property can only be set to Nothing");
                    this.Dispose__Instance__(ref this.m_frmOPC_Server_LIST);
                }
            }

            public frmOption_AdminTool frmOption_AdminTool
            {
                [global::System.Diagnostics.DebuggerHidden()]
                get
                {
                    this.m_frmOption_AdminTool = Create__Instance__(this.m_frmOption_AdminTool);
                    return this.m_frmOption_AdminTool;
                }
                [global::System.Diagnostics.DebuggerHidden()]
                set
                {
                    if (ReferenceEquals(value, this.m_frmOption_AdminTool))
                        return;
                    if (value != null)
                        throw new global::System.ArgumentException("Property can only be set to Nothing");
                    this.Dispose__Instance__(ref this.m_frmOption_AdminTool);
                }
            }

            public frmOption_DBHeaders frmOption_DBHeaders
            {
                [global::System.Diagnostics.DebuggerHidden()]
                get
                {
                    this.m_frmOption_DBHeaders = Create__Instance__(this.m_frmOption_DBHeaders);
                    return this.m_frmOption_DBHeaders;
                }
                [global::System.Diagnostics.DebuggerHidden()]
                set
                {
                    if (ReferenceEquals(value, this.m_frmOption_DBHeaders))
                        return;
                    if (value != null)
                        throw new global::System.ArgumentException("Property can only be set to Nothing");
                    this.Dispose__Instance__(ref this.m_frmOption_DBHeaders);
                }
            }

            public frmOption_HTML frmOption_HTML
            {
                [global::System.Diagnostics.DebuggerHidden()]
                get
                {
                    this.m_frmOption_HTML = Create__Instance__(this.m_frmOption_HTML);
                    return this.m_frmOption_HTML;
                }
                [global::System.Diagnostics.DebuggerHidden()]
                set
                {
                    if (ReferenceEquals(value, this.m_frmOption_HTML))
                        return;
                    if (value != null)
                        throw new global::System.ArgumentException("Property can only be set to Nothing");
                    this.Dispose__Instance__(ref this.m_frmOption_HTML);
                }
            }

            public frmOption_MeldeStatistik frmOption_MeldeStatistik
            {
                [global::System.Diagnostics.DebuggerHidden()]
                get
                {
                    this.m_frmOption_MeldeStatistik = Create__Instance__(this.m_frmOption_MeldeStatistik);
                    return this.m_frmOption_MeldeStatistik;
                }
                [global::System.Diagnostics.DebuggerHidden()]
                set
                {
                    if (ReferenceEquals(value, this.m_frmOption_MeldeStatistik))
                        return;
                    if (value != null)
                        throw new global::System.ArgumentException("Property can only be set to Nothing");
                    this.Dispose__Instance__(ref this.m_frmOption_MeldeStatistik);
                }
            }

            public frmOption_MeldeSystem frmOption_MeldeSystem
            {
                [global::System.Diagnostics.DebuggerHidden()]
                get
                {
                    this.m_frmOption_MeldeSystem = Create__Instance__(this.m_frmOption_MeldeSystem);
                    return this.m_frmOption_MeldeSystem;
                }
                [global::System.Diagnostics.DebuggerHidden()]
                set
                {
                    if (ReferenceEquals(value, this.m_frmOption_MeldeSystem))
                        return;
                    if (value != null)
                        throw new global::System.ArgumentException("Property can only be set to Nothing");
                    this.Dispose__Instance__(ref this.m_frmOption_MeldeSystem);
                }
            }

            public frmOption_NewsManager frmOption_NewsManager
            {
                [global::System.Diagnostics.DebuggerHidden()]
                get
                {
                    this.m_frmOption_NewsManager = Create__Instance__(this.m_frmOption_NewsManager);
                    return this.m_frmOption_NewsManager;
                }
                [global::System.Diagnostics.DebuggerHidden()]
                set
                {
                    if (ReferenceEquals(value, this.m_frmOption_NewsManager))
                        return;
                    if (value != null)
                        throw new global::System.ArgumentException("Property can only be set to Nothing");
                    this.Dispose__Instance__(ref this.m_frmOption_NewsManager);
                }
            }

            public frmOption_Protokoll frmOption_Protokoll
            {
                [global::System.Diagnostics.DebuggerHidden()]
                get
                {
                    this.m_frmOption_Protokoll = Create__Instance__(this.m_frmOption_Protokoll);
                    return this.m_frmOption_Protokoll;
                }
                [global::System.Diagnostics.DebuggerHidden()]
                set
                {
                    if (ReferenceEquals(value, this.m_frmOption_Protokoll))
                        return;
                    if (value != null)
                        throw new global::System.ArgumentException("Property can only be set to Nothing");
                    this.Dispose__Instance__(ref this.m_frmOption_Protokoll);
                }
            }

            public frmOption_Recipe frmOption_Recipe
            {
                [global::System.Diagnostics.DebuggerHidden()]
                get
                {
                    this.m_frmOption_Recipe = Create__Instance__(this.m_frmOption_Recipe);
                    return this.m_frmOption_Recipe;
                }
                [global::System.Diagnostics.DebuggerHidden()]
                set
                {
                    if (ReferenceEquals(value, this.m_frmOption_Recipe))
                        return;
                    if (value != null)
                        throw new global::System.ArgumentException("Property can only be set to Nothing");
                    this.Dispose__Instance__(ref this.m_frmOption_Recipe);
                }
            }

            public frmPasswortEingabe frmPasswortEingabe
            {
                [global::System.Diagnostics.DebuggerHidden()]
                get
                {
                    this.m_frmPasswortEingabe = Create__Instance__(this.m_frmPasswortEingabe);
                    return this.m_frmPasswortEingabe;
                }
                [global::System.Diagnostics.DebuggerHidden()]
                set
                {
                    if (ReferenceEquals(value, this.m_frmPasswortEingabe))
                        return;
                    if (value != null)
                        throw new global::System.ArgumentException("Property can only be set to Nothing");
                    this.Dispose__Instance__(ref this.m_frmPasswortEingabe);
                }
            }

            public frmPictureListe frmPictureListe
            {
                [global::System.Diagnostics.DebuggerHidden()]
                get
                {
                    this.m_frmPictureListe = Create__Instance__(this.m_frmPictureListe);
                    return this.m_frmPictureListe;
                }
                [global::System.Diagnostics.DebuggerHidden()]
                set
                {
                    if (ReferenceEquals(value, this.m_frmPictureListe))
                        return;
                    if (value != null)
                        throw new global::System.ArgumentException("Property can only be set to Nothing");
                    this.Dispose__Instance__(ref this.m_frmPictureListe);
                }
            }

            public frmPicturePreview frmPicturePreview
            {
                [global::System.Diagnostics.DebuggerHidden()]
                get
                {
                    this.m_frmPicturePreview = Create__Instance__(this.m_frmPicturePreview);
                    return this.m_frmPicturePreview;
                }
                [global::System.Diagnostics.DebuggerHidden()]
                set
                {
                    if (ReferenceEquals(value, this.m_frmPicturePreview))
                        return;
                    if (value != null)
                        throw new global::System.ArgumentException("Property can only be set to Nothing");
                    this.Dispose__Instance__(ref this.m_frmPicturePreview);
                }
            }

            public frmPictureWizard frmPictureWizard
            {
                [global::System.Diagnostics.DebuggerHidden()]
                get
                {
                    this.m_frmPictureWizard = Create__Instance__(this.m_frmPictureWizard);
                    return this.m_frmPictureWizard;
                }
                [global::System.Diagnostics.DebuggerHidden()]
                set
                {
                    if (ReferenceEquals(value, this.m_frmPictureWizard))
                        return;
                    if (value != null)
                        throw new global::System.ArgumentException("Property can only be set to Nothing");
                    this.Dispose__Instance__(ref this.m_frmPictureWizard);
                }
            }

            public frmPrint frmPrint
            {
                [global::System.Diagnostics.DebuggerHidden()]
                get
                {
                    this.m_frmPrint = Create__Instance__(this.m_frmPrint);
                    return this.m_frmPrint;
                }
                [global::System.Diagnostics.DebuggerHidden()]
                set
                {
                    if (ReferenceEquals(value, this.m_frmPrint))
                        return;
                    if (value != null)
                        throw new global::System.ArgumentException("Property can only be set to Nothing");
                    this.Dispose__Instance__(ref this.m_frmPrint);
                }
            }

            public frmProjectChangeLog frmProjectChangeLog
            {
                [global::System.Diagnostics.DebuggerHidden()]
                get
                {
                    this.m_frmProjectChangeLog = Create__Instance__(this.m_frmProjectChangeLog);
                    return this.m_frmProjectChangeLog;
                }
                [global::System.Diagnostics.DebuggerHidden()]
                set
                {
                    if (ReferenceEquals(value, this.m_frmProjectChangeLog))
                        return;
                    if (value != null)
                        throw new global::System.ArgumentException("Property can only be set to Nothing");
                    this.Dispose__Instance__(ref this.m_frmProjectChangeLog);
                }
            }

            public frmProjectWizard frmProjectWizard
            {
                [global::System.Diagnostics.DebuggerHidden()]
                get
                {
                    this.m_frmProjectWizard = Create__Instance__(this.m_frmProjectWizard);
                    return this.m_frmProjectWizard;
                }
                [global::System.Diagnostics.DebuggerHidden()]
                set
                {
                    if (ReferenceEquals(value, this.m_frmProjectWizard))
                        return;
                    if (value != null)
                        throw new global::System.ArgumentException("Property can only be set to Nothing");
                    this.Dispose__Instance__(ref this.m_frmProjectWizard);
                }
            }

            public frmProjektEigenschaften frmProjektEigenschaften
            {
                [global::System.Diagnostics.DebuggerHidden()]
                get
                {
                    this.m_frmProjektEigenschaften = Create__Instance__(this.m_frmProjektEigenschaften);
                    return this.m_frmProjektEigenschaften;
                }
                [global::System.Diagnostics.DebuggerHidden()]
                set
                {
                    if (ReferenceEquals(value, this.m_frmProjektEigenschaften))
                        return;
                    if (value != null)
                        throw new global::System.ArgumentException("Property can only be set to Nothing");
                    this.Dispose__Instance__(ref this.m_frmProjektEigenschaften);
                }
            }

            public frmProperties frmProperties
            {
                [global::System.Diagnostics.DebuggerHidden()]
                get
                {
                    this.m_frmProperties = Create__Instance__(this.m_frmProperties);
                    return this.m_frmProperties;
                }
                [global::System.Diagnostics.DebuggerHidden()]
                set
                {
                    if (ReferenceEquals(value, this.m_frmProperties))
                        return;
                    if (value != null)
                        throw new global::System.ArgumentException("Property can only be set to Nothing");
                    this.Dispose__Instance__(ref this.m_frmProperties);
                }
            }

            public frmPVQuerVerweis frmPVQuerVerweis
            {
                [global::System.Diagnostics.DebuggerHidden()]
                get
                {
                    this.m_frmPVQuerVerweis = Create__Instance__(this.m_frmPVQuerVerweis);
                    return this.m_frmPVQuerVerweis;
                }
                [global::System.Diagnostics.DebuggerHidden()]
                set
                {
                    if (ReferenceEquals(value, this.m_frmPVQuerVerweis))
                        return;
                    if (value != null)
                        throw new global::System.ArgumentException("Property can only be set to Nothing");
                    this.Dispose__Instance__(ref this.m_frmPVQuerVerweis);
                }
            }

            public frmPwdCheck frmPwdCheck
            {
                [global::System.Diagnostics.DebuggerHidden()]
                get
                {
                    this.m_frmPwdCheck = Create__Instance__(this.m_frmPwdCheck);
                    return this.m_frmPwdCheck;
                }
                [global::System.Diagnostics.DebuggerHidden()]
                set
                {
                    if (ReferenceEquals(value, this.m_frmPwdCheck))
                        return;
                    if (value != null)
                        throw new global::System.ArgumentException("Property can only be set to Nothing");
                    this.Dispose__Instance__(ref this.m_frmPwdCheck);
                }
            }

            public frmRListe frmRListe
            {
                [global::System.Diagnostics.DebuggerHidden()]
                get
                {
                    this.m_frmRListe = Create__Instance__(this.m_frmRListe);
                    return this.m_frmRListe;
                }
                [global::System.Diagnostics.DebuggerHidden()]
                set
                {
                    if (ReferenceEquals(value, this.m_frmRListe))
                        return;
                    if (value != null)
                        throw new global::System.ArgumentException("Property can only be set to Nothing");
                    this.Dispose__Instance__(ref this.m_frmRListe);
                }
            }

            public frmSearchField frmSearchField
            {
                [global::System.Diagnostics.DebuggerHidden()]
                get
                {
                    this.m_frmSearchField = Create__Instance__(this.m_frmSearchField);
                    return this.m_frmSearchField;
                }
                [global::System.Diagnostics.DebuggerHidden()]
                set
                {
                    if (ReferenceEquals(value, this.m_frmSearchField))
                        return;
                    if (value != null)
                        throw new global::System.ArgumentException("Property can only be set to Nothing");
                    this.Dispose__Instance__(ref this.m_frmSearchField);
                }
            }

            public frmSelectDBField frmSelectDBField
            {
                [global::System.Diagnostics.DebuggerHidden()]
                get
                {
                    this.m_frmSelectDBField = Create__Instance__(this.m_frmSelectDBField);
                    return this.m_frmSelectDBField;
                }
                [global::System.Diagnostics.DebuggerHidden()]
                set
                {
                    if (ReferenceEquals(value, this.m_frmSelectDBField))
                        return;
                    if (value != null)
                        throw new global::System.ArgumentException("Property can only be set to Nothing");
                    this.Dispose__Instance__(ref this.m_frmSelectDBField);
                }
            }

            public frmSendToDevice frmSendToDevice
            {
                [global::System.Diagnostics.DebuggerHidden()]
                get
                {
                    this.m_frmSendToDevice = Create__Instance__(this.m_frmSendToDevice);
                    return this.m_frmSendToDevice;
                }
                [global::System.Diagnostics.DebuggerHidden()]
                set
                {
                    if (ReferenceEquals(value, this.m_frmSendToDevice))
                        return;
                    if (value != null)
                        throw new global::System.ArgumentException("Property can only be set to Nothing");
                    this.Dispose__Instance__(ref this.m_frmSendToDevice);
                }
            }

            public frmSnmpKonfigurator frmSnmpKonfigurator
            {
                [global::System.Diagnostics.DebuggerHidden()]
                get
                {
                    this.m_frmSnmpKonfigurator = Create__Instance__(this.m_frmSnmpKonfigurator);
                    return this.m_frmSnmpKonfigurator;
                }
                [global::System.Diagnostics.DebuggerHidden()]
                set
                {
                    if (ReferenceEquals(value, this.m_frmSnmpKonfigurator))
                        return;
                    if (value != null)
                        throw new global::System.ArgumentException("Property can only be set to Nothing");
                    this.Dispose__Instance__(ref this.m_frmSnmpKonfigurator);
                }
            }

            public frmSpeechKonfigurator frmSpeechKonfigurator
            {
                [global::System.Diagnostics.DebuggerHidden()]
                get
                {
                    this.m_frmSpeechKonfigurator = Create__Instance__(this.m_frmSpeechKonfigurator);
                    return this.m_frmSpeechKonfigurator;
                }
                [global::System.Diagnostics.DebuggerHidden()]
                set
                {
                    if (ReferenceEquals(value, this.m_frmSpeechKonfigurator))
                        return;
                    if (value != null)
                        throw new global::System.ArgumentException("Property can only be set to Nothing");
                    this.Dispose__Instance__(ref this.m_frmSpeechKonfigurator);
                }
            }

            public frmSplash frmSplash
            {
                [global::System.Diagnostics.DebuggerHidden()]
                get
                {
                    this.m_frmSplash = Create__Instance__(this.m_frmSplash);
                    return this.m_frmSplash;
                }
                [global::System.Diagnostics.DebuggerHidden()]
                set
                {
                    if (ReferenceEquals(value, this.m_frmSplash))
                        return;
                    if (value != null)
                        throw new global::System.ArgumentException("Property can only be set to Nothing");
                    this.Dispose__Instance__(ref this.m_frmSplash);
                }
            }

            public frmSplashScreen frmSplashScreen
            {
                [global::System.Diagnostics.DebuggerHidden()]
                get
                {
                    this.m_frmSplashScreen = Create__Instance__(this.m_frmSplashScreen);
                    return this.m_frmSplashScreen;
                }
                [global::System.Diagnostics.DebuggerHidden()]
                set
                {
                    if (ReferenceEquals(value, this.m_frmSplashScreen))
                        return;
                    if (value != null)
                        throw new global::System.ArgumentException("Property can only be set to Nothing");
                    this.Dispose__Instance__(ref this.m_frmSplashScreen);
                }
            }

            public frmSprachenKopieren frmSprachenKopieren
            {
                [global::System.Diagnostics.DebuggerHidden()]
                get
                {
                    this.m_frmSprachenKopieren = Create__Instance__(this.m_frmSprachenKopieren);
                    return this.m_frmSprachenKopieren;
                }
                [global::System.Diagnostics.DebuggerHidden()]
                set
                {
                    if (ReferenceEquals(value, this.m_frmSprachenKopieren))
                        return;
                    if (value != null)
                        throw new global::System.ArgumentException("Property can only be set to Nothing");
                    this.Dispose__Instance__(ref this.m_frmSprachenKopieren);
                }
            }

            public frmStringsAendernIndiziert frmStringsAendernIndiziert
            {
                [global::System.Diagnostics.DebuggerHidden()]
                get
                {
                    this.m_frmStringsAendernIndiziert = Create__Instance__(this.m_frmStringsAendernIndiziert);
                    return this.m_frmStringsAendernIndiziert;
                }
                [global::System.Diagnostics.DebuggerHidden()]
                set
                {
                    if (ReferenceEquals(value, this.m_frmStringsAendernIndiziert))
                        return;
                    if (value != null)
                        throw new global::System.ArgumentException("Property can only be set to Nothing");
                    this.Dispose__Instance__(ref this.m_frmStringsAendernIndiziert);
                }
            }

            public frmSymbolPreview frmSymbolPreview
            {
                [global::System.Diagnostics.DebuggerHidden()]
                get
                {
                    this.m_frmSymbolPreview = Create__Instance__(this.m_frmSymbolPreview);
                    return this.m_frmSymbolPreview;
                }
                [global::System.Diagnostics.DebuggerHidden()]
                set
                {
                    if (ReferenceEquals(value, this.m_frmSymbolPreview))
                        return;
                    if (value != null)
                        throw new global::System.ArgumentException("Property can only be set to Nothing");
                    this.Dispose__Instance__(ref this.m_frmSymbolPreview);
                }
            }

            public frmSysInfo frmSysInfo
            {
                [global::System.Diagnostics.DebuggerHidden()]
                get
                {
                    this.m_frmSysInfo = Create__Instance__(this.m_frmSysInfo);
                    return this.m_frmSysInfo;
                }
                [global::System.Diagnostics.DebuggerHidden()]
                set
                {
                    if (ReferenceEquals(value, this.m_frmSysInfo))
                        return;
                    if (value != null)
                        throw new global::System.ArgumentException("Property can only be set to Nothing");
                    this.Dispose__Instance__(ref this.m_frmSysInfo);
                }
            }

            public frmTest frmTest
            {
                [global::System.Diagnostics.DebuggerHidden()]
                get
                {
                    this.m_frmTest = Create__Instance__(this.m_frmTest);
                    return this.m_frmTest;
                }
                [global::System.Diagnostics.DebuggerHidden()]
                set
                {
                    if (ReferenceEquals(value, this.m_frmTest))
                        return;
                    if (value != null)
                        throw new global::System.ArgumentException("Property can only be set to Nothing");
                    this.Dispose__Instance__(ref this.m_frmTest);
                }
            }

            public frmToolBox frmToolBox
            {
                [global::System.Diagnostics.DebuggerHidden()]
                get
                {
                    this.m_frmToolBox = Create__Instance__(this.m_frmToolBox);
                    return this.m_frmToolBox;
                }
                [global::System.Diagnostics.DebuggerHidden()]
                set
                {
                    if (ReferenceEquals(value, this.m_frmToolBox))
                        return;
                    if (value != null)
                        throw new global::System.ArgumentException("Property can only be set to Nothing");
                    this.Dispose__Instance__(ref this.m_frmToolBox);
                }
            }

            public frmTransmission frmTransmission
            {
                [global::System.Diagnostics.DebuggerHidden()]
                get
                {
                    this.m_frmTransmission = Create__Instance__(this.m_frmTransmission);
                    return this.m_frmTransmission;
                }
                [global::System.Diagnostics.DebuggerHidden()]
                set
                {
                    if (ReferenceEquals(value, this.m_frmTransmission))
                        return;
                    if (value != null)
                        throw new global::System.ArgumentException("Property can only be set to Nothing");
                    this.Dispose__Instance__(ref this.m_frmTransmission);
                }
            }

            public frmUpdate frmUpdate
            {
                [global::System.Diagnostics.DebuggerHidden()]
                get
                {
                    this.m_frmUpdate = Create__Instance__(this.m_frmUpdate);
                    return this.m_frmUpdate;
                }
                [global::System.Diagnostics.DebuggerHidden()]
                set
                {
                    if (ReferenceEquals(value, this.m_frmUpdate))
                        return;
                    if (value != null)
                        throw new global::System.ArgumentException("Property can only be set to Nothing");
                    this.Dispose__Instance__(ref this.m_frmUpdate);
                }
            }

            public frmVariablenWizard frmVariablenWizard
            {
                [global::System.Diagnostics.DebuggerHidden()]
                get
                {
                    this.m_frmVariablenWizard = Create__Instance__(this.m_frmVariablenWizard);
                    return this.m_frmVariablenWizard;
                }
                [global::System.Diagnostics.DebuggerHidden()]
                set
                {
                    if (ReferenceEquals(value, this.m_frmVariablenWizard))
                        return;
                    if (value != null)
                        throw new global::System.ArgumentException("Property can only be set to Nothing");
                    this.Dispose__Instance__(ref this.m_frmVariablenWizard);
                }
            }

            public frmVDF_Vorgabe frmVDF_Vorgabe
            {
                [global::System.Diagnostics.DebuggerHidden()]
                get
                {
                    this.m_frmVDF_Vorgabe = Create__Instance__(this.m_frmVDF_Vorgabe);
                    return this.m_frmVDF_Vorgabe;
                }
                [global::System.Diagnostics.DebuggerHidden()]
                set
                {
                    if (ReferenceEquals(value, this.m_frmVDF_Vorgabe))
                        return;
                    if (value != null)
                        throw new global::System.ArgumentException("Property can only be set to Nothing");
                    this.Dispose__Instance__(ref this.m_frmVDF_Vorgabe);
                }
            }

            public frmVDFGruppe frmVDFGruppe
            {
                [global::System.Diagnostics.DebuggerHidden()]
                get
                {
                    this.m_frmVDFGruppe = Create__Instance__(this.m_frmVDFGruppe);
                    return this.m_frmVDFGruppe;
                }
                [global::System.Diagnostics.DebuggerHidden()]
                set
                {
                    if (ReferenceEquals(value, this.m_frmVDFGruppe))
                        return;
                    if (value != null)
                        throw new global::System.ArgumentException("Property can only be set to Nothing");
                    this.Dispose__Instance__(ref this.m_frmVDFGruppe);
                }
            }

            public frmWhiteListCheck frmWhiteListCheck
            {
                [global::System.Diagnostics.DebuggerHidden()]
                get
                {
                    this.m_frmWhiteListCheck = Create__Instance__(this.m_frmWhiteListCheck);
                    return this.m_frmWhiteListCheck;
                }
                [global::System.Diagnostics.DebuggerHidden()]
                set
                {
                    if (ReferenceEquals(value, this.m_frmWhiteListCheck))
                        return;
                    if (value != null)
                        throw new global::System.ArgumentException("Property can only be set to Nothing");
                    this.Dispose__Instance__(ref this.m_frmWhiteListCheck);
                }
            }

            public frmWhitelistEditor frmWhitelistEditor
            {
                [global::System.Diagnostics.DebuggerHidden()]
                get
                {
                    this.m_frmWhitelistEditor = Create__Instance__(this.m_frmWhitelistEditor);
                    return this.m_frmWhitelistEditor;
                }
                [global::System.Diagnostics.DebuggerHidden()]
                set
                {
                    if (ReferenceEquals(value, this.m_frmWhitelistEditor))
                        return;
                    if (value != null)
                        throw new global::System.ArgumentException("Property can only be set to Nothing");
                    this.Dispose__Instance__(ref this.m_frmWhitelistEditor);
                }
            }

            public SCRIPT_FRM SCRIPT_FRM
            {
                [global::System.Diagnostics.DebuggerHidden()]
                get
                {
                    this.m_SCRIPT_FRM = Create__Instance__(this.m_SCRIPT_FRM);
                    return this.m_SCRIPT_FRM;
                }
                [global::System.Diagnostics.DebuggerHidden()]
                set
                {
                    if (ReferenceEquals(value, this.m_SCRIPT_FRM))
                        return;
                    if (value != null)
                        throw new global::System.ArgumentException("Property can only be set to Nothing");
                    this.Dispose__Instance__(ref this.m_SCRIPT_FRM);
                }
            }

            public SCRIPT_FRM_FindReplace SCRIPT_FRM_FindReplace
            {
                [global::System.Diagnostics.DebuggerHidden()]
                get
                {
                    this.m_SCRIPT_FRM_FindReplace = Create__Instance__(this.m_SCRIPT_FRM_FindReplace);
                    return this.m_SCRIPT_FRM_FindReplace;
                }
                [global::System.Diagnostics.DebuggerHidden()]
                set
                {
                    if (ReferenceEquals(value, this.m_SCRIPT_FRM_FindReplace))
                        return;
                    if (value != null)
                        throw new global::System.ArgumentException("Property can only be set to Nothing");
                    this.Dispose__Instance__(ref this.m_SCRIPT_FRM_FindReplace);
                }
            }

            public Script_frm_GlobalNamenListe Script_frm_GlobalNamenListe
            {
                [global::System.Diagnostics.DebuggerHidden()]
                get
                {
                    this.m_Script_frm_GlobalNamenListe = Create__Instance__(this.m_Script_frm_GlobalNamenListe);
                    return this.m_Script_frm_GlobalNamenListe;
                }
                [global::System.Diagnostics.DebuggerHidden()]
                set
                {
                    if (ReferenceEquals(value, this.m_Script_frm_GlobalNamenListe))
                        return;
                    if (value != null)
                        throw new global::System.ArgumentException("Property can only be set to Nothing");
                    this.Dispose__Instance__(ref this.m_Script_frm_GlobalNamenListe);
                }
            }

            public SCRIPT_FRM_LOAD SCRIPT_FRM_LOAD
            {
                [global::System.Diagnostics.DebuggerHidden()]
                get
                {
                    this.m_SCRIPT_FRM_LOAD = Create__Instance__(this.m_SCRIPT_FRM_LOAD);
                    return this.m_SCRIPT_FRM_LOAD;
                }
                [global::System.Diagnostics.DebuggerHidden()]
                set
                {
                    if (ReferenceEquals(value, this.m_SCRIPT_FRM_LOAD))
                        return;
                    if (value != null)
                        throw new global::System.ArgumentException("Property can only be set to Nothing");
                    this.Dispose__Instance__(ref this.m_SCRIPT_FRM_LOAD);
                }
            }

            public SCRIPT_FRM_Report SCRIPT_FRM_Report
            {
                [global::System.Diagnostics.DebuggerHidden()]
                get
                {
                    this.m_SCRIPT_FRM_Report = Create__Instance__(this.m_SCRIPT_FRM_Report);
                    return this.m_SCRIPT_FRM_Report;
                }
                [global::System.Diagnostics.DebuggerHidden()]
                set
                {
                    if (ReferenceEquals(value, this.m_SCRIPT_FRM_Report))
                        return;
                    if (value != null)
                        throw new global::System.ArgumentException("Property can only be set to Nothing");
                    this.Dispose__Instance__(ref this.m_SCRIPT_FRM_Report);
                }
            }

            public SCRIPT_FRM_SCRIPT_CLIENT SCRIPT_FRM_SCRIPT_CLIENT
            {
                [global::System.Diagnostics.DebuggerHidden()]
                get
                {
                    this.m_SCRIPT_FRM_SCRIPT_CLIENT = Create__Instance__(this.m_SCRIPT_FRM_SCRIPT_CLIENT);
                    return this.m_SCRIPT_FRM_SCRIPT_CLIENT;
                }
                [global::System.Diagnostics.DebuggerHidden()]
                set
                {
                    if (ReferenceEquals(value, this.m_SCRIPT_FRM_SCRIPT_CLIENT))
                        return;
                    if (value != null)
                        throw new global::System.ArgumentException("Property can only be set to Nothing");
                    this.Dispose__Instance__(ref this.m_SCRIPT_FRM_SCRIPT_CLIENT);
                }
            }

            public SCRIPT_FRM_VDF_BEDINGUNG SCRIPT_FRM_VDF_BEDINGUNG
            {
                [global::System.Diagnostics.DebuggerHidden()]
                get
                {
                    this.m_SCRIPT_FRM_VDF_BEDINGUNG = Create__Instance__(this.m_SCRIPT_FRM_VDF_BEDINGUNG);
                    return this.m_SCRIPT_FRM_VDF_BEDINGUNG;
                }
                [global::System.Diagnostics.DebuggerHidden()]
                set
                {
                    if (ReferenceEquals(value, this.m_SCRIPT_FRM_VDF_BEDINGUNG))
                        return;
                    if (value != null)
                        throw new global::System.ArgumentException("Property can only be set to Nothing");
                    this.Dispose__Instance__(ref this.m_SCRIPT_FRM_VDF_BEDINGUNG);
                }
            }

            [global::System.ThreadStatic()]
            private static global::System.Collections.Hashtable m_FormBeingCreated;
        }

        [global::System.ComponentModel.EditorBrowsableAttribute(global::System.ComponentModel.EditorBrowsableState.Never)]
        [global::Microsoft.VisualBasic.MyGroupCollection("System.Web.Services.Protocols.SoapHttpClientProtocol", "Create__Instance__", "Dispose__Instance__", "")]
        internal sealed class MyWebServices
        {

            [global::System.ComponentModel.EditorBrowsableAttribute(global::System.ComponentModel.EditorBrowsableState.Never)]
            [global::System.Diagnostics.DebuggerHidden()]
            public override bool Equals(object o)
            {
                return base.Equals(RuntimeHelpers.GetObjectValue(o));
            }

            [global::System.ComponentModel.EditorBrowsableAttribute(global::System.ComponentModel.EditorBrowsableState.Never)]
            [global::System.Diagnostics.DebuggerHidden()]
            public override int GetHashCode()
            {
                return base.GetHashCode();
            }

            [global::System.Diagnostics.DebuggerHidden()]
            [global::System.ComponentModel.EditorBrowsableAttribute(global::System.ComponentModel.EditorBrowsableState.Never)]
            internal new System.Type GetType()
            {
                return typeof(MyProject.MyWebServices);
            }

            [global::System.ComponentModel.EditorBrowsableAttribute(global::System.ComponentModel.EditorBrowsableState.Never)]
            [global::System.Diagnostics.DebuggerHidden()]
            public override string ToString()
            {
                return base.ToString();
            }
            [global::System.Diagnostics.DebuggerHidden()]
            private static T Create__Instance__<T>(T Instance) where T : new()
            {
                if (Instance == null)
                {
                    return new T();
                }

                return Instance;
            }

            [global::System.Diagnostics.DebuggerHidden()]
            private void Dispose__Instance__<T>(ref T instance)
            {
                instance = default(T);
            }

            [global::System.Diagnostics.DebuggerHidden()]
            [global::System.ComponentModel.EditorBrowsableAttribute(global::System.ComponentModel.EditorBrowsableState.Never)]
            public MyWebServices()
                : base()
            {
            }
        }

        [global::System.Runtime.InteropServices.ComVisible(false)]
        [global::System.ComponentModel.EditorBrowsable(global::System.ComponentModel.EditorBrowsableState.Never)]
        internal sealed class ThreadSafeObjectProvider<T> where T : new()
        {
            [global::System.ThreadStatic()]
            private static T m_ThreadStaticValue;

            internal T GetInstance
            {
                [global::System.Diagnostics.DebuggerHidden()]
                get
                {
                    if (m_ThreadStaticValue == null)
                    {
                        m_ThreadStaticValue = new T();
                    }

                    return m_ThreadStaticValue;
                }
            }

            [global::System.ComponentModel.EditorBrowsableAttribute(global::System.ComponentModel.EditorBrowsableState.Never)]
            [global::System.Diagnostics.DebuggerHidden()]
            public ThreadSafeObjectProvider()
                : base()
            {
            }
        }
    }
}
