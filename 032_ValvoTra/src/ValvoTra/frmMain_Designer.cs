namespace ValvoTra {
    public partial class frmMain : System.Windows.Forms.Form {

        // Für den Windows Forms-Designer ist die folgende Prozedur erforderlich
        // Sie kann mit dem Windows Forms-Designer modifiziert werden.  
        // Verwenden Sie nicht den Code-Editor zur Bearbeitung.
            [System.Diagnostics.DebuggerStepThrough()]
        private void InitializeComponent()
        {
                        this.components = new System.ComponentModel.Container();
                        System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(frmMain));
                        this.OpenFileDialog1 = new System.Windows.Forms.OpenFileDialog();
                        this.ToolbarPanel = new System.Windows.Forms.Panel();
                        this.MainMenu = new LanneTecMenuStrip();
                        this.ProjectGenerellToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
                        this.ProjectNewToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
                        this.ProjectOpenToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
                        this.ProjectSaveToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
                        this.ProjectSaveAsToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
                        this.ProjectDeleteToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
                        this.ToolStripSeparator17 = new System.Windows.Forms.ToolStripSeparator();
                        this.ProjectImportToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
                        this.ProjectExportToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
                        this.ProjectPrintToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
                        this.Project_PathopenToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
                        this.Project_ChangePicSizeToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
                        this.ProjectPropertiesMenuToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
                        this.ToolStripMenuItem2 = new System.Windows.Forms.ToolStripMenuItem();
                        this.ToolStripSeparator40 = new System.Windows.Forms.ToolStripSeparator();
                        this.ProjectTestToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
                        this.ProjectSendFilesToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
                        this.ProjectGetFilesToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
                        this.ToolStripSeparator18 = new System.Windows.Forms.ToolStripSeparator();
                        this.ExportProjectSanddeleteToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
                        this.ProjectExitToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
                        this.PictureGenerellToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
                        this.PictureNewToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
                        this.PictureEditToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
                        this.PictureEditStdAppToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
                        this.ToolStripSeparator19 = new System.Windows.Forms.ToolStripSeparator();
                        this.PictureListToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
                        this.PictureCopyToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
                        this.PictureDeleteToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
                        this.PictureFixFieldsToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
                        this.ToolStripSeparator36 = new System.Windows.Forms.ToolStripSeparator();
                        this.PictureChangeNameToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
                        this.PictureChangeSizeToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
                        this.ToolStripSeparator44 = new System.Windows.Forms.ToolStripSeparator();
                        this.PictureInsertContainerToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
                        this.PictureRemoveContainerToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
                        this.ToolStripSeparator20 = new System.Windows.Forms.ToolStripSeparator();
                        this.PictureMirrorHorizontalToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
                        this.PictureMirrorVerticalToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
                        this.ToolStripSeparator29 = new System.Windows.Forms.ToolStripSeparator();
                        this.PictureGesturesToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
                        this.PictureNavigationToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
                        this.ContainerGenerellToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
                        this.Container_NewToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
                        this.ContainerInsertInPictureToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
                        this.ContainerRemovefromPictureToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
                        this.ContainerEditBackGroundPictureToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
                        this.ContainerEditBackGroundPictureStdAppToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
                        this.ToolStripSeparator22 = new System.Windows.Forms.ToolStripSeparator();
                        this.ContainerListToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
                        this.ContainerCopyToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
                        this.ContainerDeleteToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
                        this.ToolStripSeparator14 = new System.Windows.Forms.ToolStripSeparator();
                        this.ContainerChangeNameToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
                        this.ContainerChangeSizeToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
                        this.ToolStripSeparator21 = new System.Windows.Forms.ToolStripSeparator();
                        this.ContainerMirrorHorizontalToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
                        this.ContainerMirrorVerticalToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
                        this.LayerGenerellToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
                        this.Layer0ToolStripMenuItem = new LanneTecToolStripMenuItem();
                        this.Layer1ToolStripMenuItem = new LanneTecToolStripMenuItem();
                        this.Layer2ToolStripMenuItem = new LanneTecToolStripMenuItem();
                        this.Layer3ToolStripMenuItem = new LanneTecToolStripMenuItem();
                        this.Layer4ToolStripMenuItem = new LanneTecToolStripMenuItem();
                        this.Layer5ToolStripMenuItem = new LanneTecToolStripMenuItem();
                        this.Layer6ToolStripMenuItem = new LanneTecToolStripMenuItem();
                        this.Layer7ToolStripMenuItem = new LanneTecToolStripMenuItem();
                        this.Layer8ToolStripMenuItem = new LanneTecToolStripMenuItem();
                        this.Layer9ToolStripMenuItem = new LanneTecToolStripMenuItem();
                        this.Layer10ToolStripMenuItem = new LanneTecToolStripMenuItem();
                        this.Layer11ToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
                        this.Layer12ToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
                        this.Layer13ToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
                        this.Layer14ToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
                        this.Layer15ToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
                        this.ToolStripSeparator23 = new System.Windows.Forms.ToolStripSeparator();
                        this.LayerAllToolStripMenuItem = new LanneTecToolStripMenuItem();
                        this.LayerAllOffToolStripMenuItem = new LanneTecToolStripMenuItem();
                        this.ToolStripSeparator43 = new System.Windows.Forms.ToolStripSeparator();
                        this.LayereigenschaftenToolStripMenuItem = new LanneTecToolStripMenuItem();
                        this.FieldGenerellToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
                        this.FieldNewToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
                        this.FieldtypedezimalToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
                        this.FieldtypeschalterToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
                        this.FieldtypetasterToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
                        this.FieldtypebitschalterToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
                        this.FieldtypemeldetextToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
                        this.FieldtypeanalogbalkenToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
                        this.FieldtypezeitToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
                        this.FieldtypedatumToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
                        this.FieldtypeTimelineToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
                        this.FieldtypeasciistringToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
                        this.FieldtypekreiszeigerToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
                        this.FieldtypebezeichnungToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
                        this.ToolStripSeparator37 = new System.Windows.Forms.ToolStripSeparator();
                        this.FieldtypemenuToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
                        this.FieldtypemenüschalterToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
                        this.FieldtypeapplikationendeToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
                        this.FieldtypeaufrufToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
                        this.FieldtyperezeptToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
                        this.FieldrezeptrezeptladenToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
                        this.FieldrezeptrezeptspeichernToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
                        this.FieldrezeptrezeptlöschenToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
                        this.FieldtypereportsToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
                        this.FieldreporttextToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
                        this.FieldreportdbToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
                        this.FieldtypemeldestatistikToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
                        this.FieldtypelogviewToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
                        this.ToolStripSeparator38 = new System.Windows.Forms.ToolStripSeparator();
                        this.FieldtypeformfarbschalterToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
                        this.FieldtypesymbolanimationToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
                        this.FieldtypetabelleToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
                        this.FielddiagramsToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
                        this.FieldtypeChartToolStripMenuItem1 = new System.Windows.Forms.ToolStripMenuItem();
                        this.FieldtypeliniendiagrammToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
                        this.FieldtypelinienanimationToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
                        this.FieldtypeproformatToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
                        this.FieldtypebildformatToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
                        this.FieldtypetastentransferToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
                        this.FieldtypeprotokollblockToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
                        this.FieldtypemediaToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
                        this.FieldtypelinienschreiberToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
                        this.FieldtypeskalaToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
                        this.FieldtypeDBProviderToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
                        this.FieldtypesystemfeldToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
                        this.FieldCopytoClipToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
                        this.FieldCutToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
                        this.FieldPastefromClipboardToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
                        this.FieldCopyDirectToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
                        this.FrmFieldMoveDuplicateToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
                        this.FieldDeleteToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
                        this.ToolStripSeparator46 = new System.Windows.Forms.ToolStripSeparator();
                        this.FieldUndoToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
                        this.FieldRedoToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
                        this.ToolStripSeparator24 = new System.Windows.Forms.ToolStripSeparator();
                        this.field_SelectAll = new System.Windows.Forms.ToolStripMenuItem();
                        this.field_InvertSelection = new System.Windows.Forms.ToolStripMenuItem();
                        this.ToolStripSeparator50 = new System.Windows.Forms.ToolStripSeparator();
                        this.FieldBurnInToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
                        this.FieldBurnInFullToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
                        this.FieldBurnInBorderToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
                        this.FieldSearchToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
                        this.FieldCountToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
                        this.FieldNumberingToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
                        this.FieldNumberingHorizontalToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
                        this.FieldNumberingVertikalToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
                        this.FieldPropertiesToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
                        this.FieldStylesToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
                        this.ToolStripSeparator26 = new System.Windows.Forms.ToolStripSeparator();
                        this.FieldSaveasContainerToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
                        this.ToolStripSeparator25 = new System.Windows.Forms.ToolStripSeparator();
                        this.FieldMacroSaveToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
                        this.FieldMacroLoadToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
                        this.FieldMacroDeleteToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
                        this.ToolStripSeparator27 = new System.Windows.Forms.ToolStripSeparator();
                        this.SymbolManager_Aufruf_ToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
                        this.TextGenerellToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
                        this.TextFieldToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
                        this.TextInfoToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
                        this.TextAlarmToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
                        this.ToolStripSeparator39 = new System.Windows.Forms.ToolStripSeparator();
                        this.TextReportToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
                        this.TextLWHeadersToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
                        this.TextAuthToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
                        this.TextOnlineToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
                        this.ToolStripSeparator49 = new System.Windows.Forms.ToolStripSeparator();
                        this.FrmFeldtexteVerschiebenToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
                        this.FrmFeldtexteVerschiebenToolStripMenuItem1 = new System.Windows.Forms.ToolStripMenuItem();
                        this.CommunicationGenerellToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
                        this.CommunicationChannelToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
                        this.CommunicationDBConnections = new System.Windows.Forms.ToolStripMenuItem();
                        this.Communication_VarWizardToolStrip = new System.Windows.Forms.ToolStripMenuItem();
                        this.CommunicationVDFToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
                        this.CommunicationPVQueryToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
                        this.CommunicationChannelQueryToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
                        this.FrmWhitelistToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
                        this.ToolStripSeparator28 = new System.Windows.Forms.ToolStripSeparator();
                        this.CommunicationPVMoveToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
                        this.OptionGenerellToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
                        this.OptionReceptToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
                        this.OptionProtocollToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
                        this.OptionMeldesystemToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
                        this.OptionHTMLToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
                        this.OptionScriptEditorToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
                        this.FBToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
                        this.ToolStripSeparator30 = new System.Windows.Forms.ToolStripSeparator();
                        this.OptionPrintFontsToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
                        this.OptionFontReplacementToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
                        this.ToolStripSeparator31 = new System.Windows.Forms.ToolStripSeparator();
                        this.OptionEditorSettingsToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
                        this.AppearanceGenerellToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
                        this.AppearanceZoomToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
                        this.AppearanceZoom1xToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
                        this.AppearanceZoom2xToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
                        this.AppearanceZoom4xToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
                        this.AppearanceZoom8xToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
                        this.AppearanceFullScreenToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
                        this.RefreshFieldsInPictureZORDER_ToolStripMenuItem2 = new System.Windows.Forms.ToolStripMenuItem();
                        this.ToolStripSeparator45 = new System.Windows.Forms.ToolStripSeparator();
                        this.Appearance_Raster = new System.Windows.Forms.ToolStripMenuItem();
                        this.AppearanceRasterInactiveToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
                        this.AppearanceRasterVisibleToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
                        this.ToolStripSeparator42 = new System.Windows.Forms.ToolStripSeparator();
                        this.RasterAbstand5ToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
                        this.RasterAbstand10ToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
                        this.RasterAbstand15ToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
                        this.RasterAbstand20ToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
                        this.RasterAbstand25ToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
                        this.Appearance_IntelliVDF = new System.Windows.Forms.ToolStripMenuItem();
                        this.Appearance_ToolTipsToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
                        this.ToolStripSeparator33 = new System.Windows.Forms.ToolStripSeparator();
                        this.AppearanceSymbolBarToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
                        this.AppearanceFieldBarToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
                        this.AppearancePictureBarToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
                        this.AppearanceFieldPropertiesToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
                        this.AppearanceToolboxToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
                        this.AppearanceTreeviewToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
                        this.ToolStripSeparator32 = new System.Windows.Forms.ToolStripSeparator();
                        this.AppearanceResetToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
                        this.HelpGenerellToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
                        this.HelpContentToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
                        this.ToolStripSeparator34 = new System.Windows.Forms.ToolStripSeparator();
                        this.HelpWebsiteToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
                        this.HelpForumToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
                        this.HelpEmailToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
                        this.HelpOnlineSupportToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
                        this.ToolStripSeparator35 = new System.Windows.Forms.ToolStripSeparator();
                        this.UpdateToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
                        this.ToolStripSeparator41 = new System.Windows.Forms.ToolStripSeparator();
                        this.HelpSysInfoToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
                        this.HelpAboutToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
                        this.ToolStrip1 = new LanneTecToolStrip();
                        this.Projekt_Neuanlegen = new System.Windows.Forms.ToolStripButton();
                        this.Projekt_Öffnen = new System.Windows.Forms.ToolStripButton();
                        this.Projekt_Speichern = new System.Windows.Forms.ToolStripButton();
                        this.ToolStripSeparator8 = new System.Windows.Forms.ToolStripSeparator();
                        this.Projekt_Test = new System.Windows.Forms.ToolStripButton();
                        this.ToolStripSeparator9 = new System.Windows.Forms.ToolStripSeparator();
                        this.Bild_Neu = new System.Windows.Forms.ToolStripButton();
                        this.Bild_Editieren = new System.Windows.Forms.ToolStripButton();
                        this.Bild_Liste = new System.Windows.Forms.ToolStripButton();
                        this.SymbolManager_Aufrufen_ToolStripButton = new System.Windows.Forms.ToolStripButton();
                        this.ToolStripSeparator10 = new System.Windows.Forms.ToolStripSeparator();
                        this.Feld_Neu = new System.Windows.Forms.ToolStripDropDownButton();
                        this.Feld_Editieren = new System.Windows.Forms.ToolStripButton();
                        this.Feld_kopieren = new System.Windows.Forms.ToolStripButton();
                        this.Feld_Cut = new System.Windows.Forms.ToolStripButton();
                        this.Feld_Paste = new System.Windows.Forms.ToolStripButton();
                        this.Feld_Löschen = new System.Windows.Forms.ToolStripButton();
                        this.ToolStripSeparator47 = new System.Windows.Forms.ToolStripSeparator();
                        this.mnuUndo = new System.Windows.Forms.ToolStripButton();
                        this.mnuRedo = new System.Windows.Forms.ToolStripButton();
                        this.ToolStripSeparator11 = new System.Windows.Forms.ToolStripSeparator();
                        this.Kommunikation_einstellen = new System.Windows.Forms.ToolStripButton();
                        this.VDF_Bearbeiten = new System.Windows.Forms.ToolStripButton();
                        this.ToolStripSeparator12 = new System.Windows.Forms.ToolStripSeparator();
                        this.HTML_Bearbeiten = new System.Windows.Forms.ToolStripButton();
                        this.Rezeptur_Bearbeiten = new System.Windows.Forms.ToolStripButton();
                        this.Protokollierung_bearbeiten = new System.Windows.Forms.ToolStripButton();
                        this.Meldesystem_Bearbeiten = new System.Windows.Forms.ToolStripButton();
                        this.ToolStripSeparator13 = new System.Windows.Forms.ToolStripSeparator();
                        this.ScriptEditor_Aufrufen = new System.Windows.Forms.ToolStripButton();
                        this.FB_Editor_ToolStripButton = new System.Windows.Forms.ToolStripButton();
                        this.ToolStripSeparator48 = new System.Windows.Forms.ToolStripSeparator();
                        this.FieldtypechartToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
                        this.ToolStripSeparator3 = new System.Windows.Forms.ToolStripSeparator();
                        this.ToolStripSeparator1 = new System.Windows.Forms.ToolStripSeparator();
                        this.ToolStripSeparator2 = new System.Windows.Forms.ToolStripSeparator();
                        this.ToolStripSeparator4 = new System.Windows.Forms.ToolStripSeparator();
                        this.ToolStripSeparator5 = new System.Windows.Forms.ToolStripSeparator();
                        this.ToolStripSeparator7 = new System.Windows.Forms.ToolStripSeparator();
                        this.ToolStripSeparator6 = new System.Windows.Forms.ToolStripSeparator();
                        this.SaveFileDialog1 = new System.Windows.Forms.SaveFileDialog();
                        this.Status = new System.Windows.Forms.StatusStrip();
                        this.Label1 = new System.Windows.Forms.ToolStripStatusLabel();
                        this.Label2 = new System.Windows.Forms.ToolStripStatusLabel();
                        this.lblImageSize = new System.Windows.Forms.ToolStripStatusLabel();
                        this.Label3 = new System.Windows.Forms.ToolStripStatusLabel();
                        this.Label4 = new System.Windows.Forms.ToolStripStatusLabel();
                        this.lblTimeStamp = new System.Windows.Forms.ToolStripStatusLabel();
                        this.dockPanel = new LanneTecDockPanel();
                        this.tmrMemory = new System.Windows.Forms.Timer(this.components);
                        this.Timer1 = new System.Windows.Forms.Timer(this.components);
                        this.Timer_Handle_überwachung = new System.Windows.Forms.Timer(this.components);
                        this.Timer2 = new System.Windows.Forms.Timer(this.components);
                        this.ToolbarPanel.SuspendLayout();
                        this.MainMenu.SuspendLayout();
                        this.ToolStrip1.SuspendLayout();
                        this.Status.SuspendLayout();
                        this.SuspendLayout();
            // 
            // OpenFileDialog1
            // 
            this.OpenFileDialog1.Filter = resources.GetString("OpenFileDialog1.Filter");
            // 
            // ToolbarPanel
            // 
            this.ToolbarPanel.BackColor = System.Drawing.SystemColors.Control;
            this.ToolbarPanel.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch;
            this.ToolbarPanel.Controls.Add(this.MainMenu);
            this.ToolbarPanel.Controls.Add(this.ToolStrip1);
            this.ToolbarPanel.Dock = System.Windows.Forms.DockStyle.Top;
            this.ToolbarPanel.Location = new System.Drawing.Point(0, 0);
            this.ToolbarPanel.Name = "ToolbarPanel";
            this.ToolbarPanel.Size = new System.Drawing.Size(1195, 63);
            this.ToolbarPanel.TabIndex = 3;
            // 
            // MainMenu
            // 
            this.MainMenu.BackColor = System.Drawing.Color.FromArgb(222, 222, 222);
            this.MainMenu.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.ProjectGenerellToolStripMenuItem,
            this.PictureGenerellToolStripMenuItem,
            this.ContainerGenerellToolStripMenuItem,
            this.LayerGenerellToolStripMenuItem,
            this.FieldGenerellToolStripMenuItem,
            this.TextGenerellToolStripMenuItem,
            this.CommunicationGenerellToolStripMenuItem,
            this.OptionGenerellToolStripMenuItem,
            this.AppearanceGenerellToolStripMenuItem,
            this.HelpGenerellToolStripMenuItem});
            this.MainMenu.Location = new System.Drawing.Point(0, 0);
            this.MainMenu.Name = "MainMenu";
            this.MainMenu.Size = new System.Drawing.Size(1195, 24);
            this.MainMenu.TabIndex = 13;
            // 
            // ProjectGenerellToolStripMenuItem
            // 
            this.ProjectGenerellToolStripMenuItem.DropDownItems.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.ProjectNewToolStripMenuItem,
            this.ProjectOpenToolStripMenuItem,
            this.ProjectSaveToolStripMenuItem,
            this.ProjectSaveAsToolStripMenuItem,
            this.ProjectDeleteToolStripMenuItem,
            this.ToolStripSeparator17,
            this.ProjectImportToolStripMenuItem,
            this.ProjectExportToolStripMenuItem,
            this.ProjectPrintToolStripMenuItem,
            this.Project_PathopenToolStripMenuItem,
            this.Project_ChangePicSizeToolStripMenuItem,
            this.ProjectPropertiesMenuToolStripMenuItem,
            this.ToolStripMenuItem2,
            this.ToolStripSeparator40,
            this.ProjectTestToolStripMenuItem,
            this.ProjectSendFilesToolStripMenuItem,
            this.ProjectGetFilesToolStripMenuItem,
            this.ToolStripSeparator18,
            this.ExportProjectSanddeleteToolStripMenuItem,
            this.ProjectExitToolStripMenuItem});
            this.ProjectGenerellToolStripMenuItem.Name = "ProjectGenerellToolStripMenuItem";
            this.ProjectGenerellToolStripMenuItem.ShortcutKeyDisplayString = "";
            this.ProjectGenerellToolStripMenuItem.Size = new System.Drawing.Size(109, 20);
            this.ProjectGenerellToolStripMenuItem.Text = "*Project_Generell";
            // 
            // ProjectNewToolStripMenuItem
            // 
            this.ProjectNewToolStripMenuItem.Image = ((System.Drawing.Image)(resources.GetObject("ProjectNewToolStripMenuItem.Image")));
            this.ProjectNewToolStripMenuItem.Name = "ProjectNewToolStripMenuItem";
            this.ProjectNewToolStripMenuItem.Size = new System.Drawing.Size(332, 22);
            this.ProjectNewToolStripMenuItem.Text = "*Project_New";
            // 
            // ProjectOpenToolStripMenuItem
            // 
            this.ProjectOpenToolStripMenuItem.Image = global::ValvoTra.My.Resources.Resources._16x16_Projekt_Öffnen;
            this.ProjectOpenToolStripMenuItem.Name = "ProjectOpenToolStripMenuItem";
            this.ProjectOpenToolStripMenuItem.Size = new System.Drawing.Size(332, 22);
            this.ProjectOpenToolStripMenuItem.Text = "*Project_Open";
            // 
            // ProjectSaveToolStripMenuItem
            // 
            this.ProjectSaveToolStripMenuItem.Enabled = false;
            this.ProjectSaveToolStripMenuItem.Image = global::ValvoTra.My.Resources.Resources._16x16_Projekt_Speichern;
            this.ProjectSaveToolStripMenuItem.Name = "ProjectSaveToolStripMenuItem";
            this.ProjectSaveToolStripMenuItem.ShortcutKeys = ((System.Windows.Forms.Keys)((System.Windows.Forms.Keys.Control | System.Windows.Forms.Keys.S)));
            this.ProjectSaveToolStripMenuItem.Size = new System.Drawing.Size(332, 22);
            this.ProjectSaveToolStripMenuItem.Text = "*Project_Save";
            // 
            // ProjectSaveAsToolStripMenuItem
            // 
            this.ProjectSaveAsToolStripMenuItem.Enabled = false;
            this.ProjectSaveAsToolStripMenuItem.Image = global::ValvoTra.My.Resources.Resources._16x16_Projekt_Speichern_Unter;
            this.ProjectSaveAsToolStripMenuItem.Name = "ProjectSaveAsToolStripMenuItem";
            this.ProjectSaveAsToolStripMenuItem.Size = new System.Drawing.Size(332, 22);
            this.ProjectSaveAsToolStripMenuItem.Text = "*Project_SaveAs";
            // 
            // ProjectDeleteToolStripMenuItem
            // 
            this.ProjectDeleteToolStripMenuItem.Enabled = false;
            this.ProjectDeleteToolStripMenuItem.Image = global::ValvoTra.My.Resources.Resources.Delete;
            this.ProjectDeleteToolStripMenuItem.Name = "ProjectDeleteToolStripMenuItem";
            this.ProjectDeleteToolStripMenuItem.Size = new System.Drawing.Size(332, 22);
            this.ProjectDeleteToolStripMenuItem.Text = "*Project_Delete";
            // 
            // ToolStripSeparator17
            // 
            this.ToolStripSeparator17.Name = "ToolStripSeparator17";
            this.ToolStripSeparator17.Size = new System.Drawing.Size(329, 6);
            // 
            // ProjectImportToolStripMenuItem
            // 
            this.ProjectImportToolStripMenuItem.Name = "ProjectImportToolStripMenuItem";
            this.ProjectImportToolStripMenuItem.Size = new System.Drawing.Size(332, 22);
            this.ProjectImportToolStripMenuItem.Text = "*Project_Import";
            // 
            // ProjectExportToolStripMenuItem
            // 
            this.ProjectExportToolStripMenuItem.Enabled = false;
            this.ProjectExportToolStripMenuItem.Name = "ProjectExportToolStripMenuItem";
            this.ProjectExportToolStripMenuItem.Size = new System.Drawing.Size(332, 22);
            this.ProjectExportToolStripMenuItem.Text = "*Project_Export";
            // 
            // ProjectPrintToolStripMenuItem
            // 
            this.ProjectPrintToolStripMenuItem.Enabled = false;
            this.ProjectPrintToolStripMenuItem.Image = ((System.Drawing.Image)(resources.GetObject("ProjectPrintToolStripMenuItem.Image")));
            this.ProjectPrintToolStripMenuItem.Name = "ProjectPrintToolStripMenuItem";
            this.ProjectPrintToolStripMenuItem.ShortcutKeys = ((System.Windows.Forms.Keys)((System.Windows.Forms.Keys.Control | System.Windows.Forms.Keys.D)));
            this.ProjectPrintToolStripMenuItem.Size = new System.Drawing.Size(332, 22);
            this.ProjectPrintToolStripMenuItem.Text = "*Project_Print";
            // 
            // Project_PathopenToolStripMenuItem
            // 
            this.Project_PathopenToolStripMenuItem.Enabled = false;
            this.Project_PathopenToolStripMenuItem.Name = "Project_PathopenToolStripMenuItem";
            this.Project_PathopenToolStripMenuItem.Size = new System.Drawing.Size(332, 22);
            this.Project_PathopenToolStripMenuItem.Text = "*Project_Path_open";
            // 
            // Project_ChangePicSizeToolStripMenuItem
            // 
            this.Project_ChangePicSizeToolStripMenuItem.Enabled = false;
            this.Project_ChangePicSizeToolStripMenuItem.Name = "Project_ChangePicSizeToolStripMenuItem";
            this.Project_ChangePicSizeToolStripMenuItem.Size = new System.Drawing.Size(332, 22);
            this.Project_ChangePicSizeToolStripMenuItem.Text = "*Project_ChangePicSize";
            // 
            // ProjectPropertiesMenuToolStripMenuItem
            // 
            this.ProjectPropertiesMenuToolStripMenuItem.Enabled = false;
            this.ProjectPropertiesMenuToolStripMenuItem.Name = "ProjectPropertiesMenuToolStripMenuItem";
            this.ProjectPropertiesMenuToolStripMenuItem.Size = new System.Drawing.Size(332, 22);
            this.ProjectPropertiesMenuToolStripMenuItem.Text = "*Project_Properties_Menu";
            // 
            // ToolStripMenuItem2
            // 
            this.ToolStripMenuItem2.Enabled = false;
            this.ToolStripMenuItem2.Name = "ToolStripMenuItem2";
            this.ToolStripMenuItem2.Size = new System.Drawing.Size(332, 22);
            this.ToolStripMenuItem2.Text = "*Project_Check";
            // 
            // ToolStripSeparator40
            // 
            this.ToolStripSeparator40.Name = "ToolStripSeparator40";
            this.ToolStripSeparator40.Size = new System.Drawing.Size(329, 6);
            // 
            // ProjectTestToolStripMenuItem
            // 
            this.ProjectTestToolStripMenuItem.Enabled = false;
            this.ProjectTestToolStripMenuItem.Image = ((System.Drawing.Image)(resources.GetObject("ProjectTestToolStripMenuItem.Image")));
            this.ProjectTestToolStripMenuItem.Name = "ProjectTestToolStripMenuItem";
            this.ProjectTestToolStripMenuItem.ShortcutKeys = System.Windows.Forms.Keys.F5;
            this.ProjectTestToolStripMenuItem.Size = new System.Drawing.Size(332, 22);
            this.ProjectTestToolStripMenuItem.Text = "*Project_Test";
            // 
            // ProjectSendFilesToolStripMenuItem
            // 
            this.ProjectSendFilesToolStripMenuItem.Enabled = false;
            this.ProjectSendFilesToolStripMenuItem.Image = global::ValvoTra.My.Resources.Resources._16x16_Sync;
            this.ProjectSendFilesToolStripMenuItem.Name = "ProjectSendFilesToolStripMenuItem";
            this.ProjectSendFilesToolStripMenuItem.Size = new System.Drawing.Size(332, 22);
            this.ProjectSendFilesToolStripMenuItem.Text = "*Project_SendFiles";
            // 
            // ProjectGetFilesToolStripMenuItem
            // 
            this.ProjectGetFilesToolStripMenuItem.Enabled = false;
            this.ProjectGetFilesToolStripMenuItem.Image = global::ValvoTra.My.Resources.Resources._16x16_Sync_Reverse;
            this.ProjectGetFilesToolStripMenuItem.Name = "ProjectGetFilesToolStripMenuItem";
            this.ProjectGetFilesToolStripMenuItem.Size = new System.Drawing.Size(332, 22);
            this.ProjectGetFilesToolStripMenuItem.Text = "*Project_GetFiles";
            // 
            // ToolStripSeparator18
            // 
            this.ToolStripSeparator18.Name = "ToolStripSeparator18";
            this.ToolStripSeparator18.Size = new System.Drawing.Size(329, 6);
            // 
            // ExportProjectSanddeleteToolStripMenuItem
            // 
            this.ExportProjectSanddeleteToolStripMenuItem.Name = "ExportProjectSanddeleteToolStripMenuItem";
            this.ExportProjectSanddeleteToolStripMenuItem.ShortcutKeys = ((System.Windows.Forms.Keys)((System.Windows.Forms.Keys.F11 | System.Windows.Forms.Keys.Shift)));
            this.ExportProjectSanddeleteToolStripMenuItem.Size = new System.Drawing.Size(332, 22);
            this.ExportProjectSanddeleteToolStripMenuItem.Text = " ExportProjectS_and_delete()";
            this.ExportProjectSanddeleteToolStripMenuItem.Visible = false;
            // 
            // ProjectExitToolStripMenuItem
            // 
            this.ProjectExitToolStripMenuItem.Image = ((System.Drawing.Image)(resources.GetObject("ProjectExitToolStripMenuItem.Image")));
            this.ProjectExitToolStripMenuItem.Name = "ProjectExitToolStripMenuItem";
            this.ProjectExitToolStripMenuItem.Size = new System.Drawing.Size(332, 22);
            this.ProjectExitToolStripMenuItem.Text = "*Project_Exit";
            // 
            // PictureGenerellToolStripMenuItem
            // 
            this.PictureGenerellToolStripMenuItem.DropDownItems.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.PictureNewToolStripMenuItem,
            this.PictureEditToolStripMenuItem,
            this.PictureEditStdAppToolStripMenuItem,
            this.ToolStripSeparator19,
            this.PictureListToolStripMenuItem,
            this.PictureCopyToolStripMenuItem,
            this.PictureDeleteToolStripMenuItem,
            this.PictureFixFieldsToolStripMenuItem,
            this.ToolStripSeparator36,
            this.PictureChangeNameToolStripMenuItem,
            this.PictureChangeSizeToolStripMenuItem,
            this.ToolStripSeparator44,
            this.PictureInsertContainerToolStripMenuItem,
            this.PictureRemoveContainerToolStripMenuItem,
            this.ToolStripSeparator20,
            this.PictureMirrorHorizontalToolStripMenuItem,
            this.PictureMirrorVerticalToolStripMenuItem,
            this.ToolStripSeparator29,
            this.PictureGesturesToolStripMenuItem,
            this.PictureNavigationToolStripMenuItem});
            this.PictureGenerellToolStripMenuItem.Enabled = false;
            this.PictureGenerellToolStripMenuItem.Name = "PictureGenerellToolStripMenuItem";
            this.PictureGenerellToolStripMenuItem.Size = new System.Drawing.Size(109, 20);
            this.PictureGenerellToolStripMenuItem.Text = "*Picture_Generell";
            // 
            // PictureNewToolStripMenuItem
            // 
            this.PictureNewToolStripMenuItem.Image = global::ValvoTra.My.Resources.Resources.Bild_Neu_16_16;
            this.PictureNewToolStripMenuItem.Name = "PictureNewToolStripMenuItem";
            this.PictureNewToolStripMenuItem.Size = new System.Drawing.Size(310, 22);
            this.PictureNewToolStripMenuItem.Text = "*Picture_New";
            // 
            // PictureEditToolStripMenuItem
            // 
            this.PictureEditToolStripMenuItem.Image = global::ValvoTra.My.Resources.Resources.Bild_Editieren_16_16;
            this.PictureEditToolStripMenuItem.Name = "PictureEditToolStripMenuItem";
            this.PictureEditToolStripMenuItem.ShortcutKeys = ((System.Windows.Forms.Keys)((System.Windows.Forms.Keys.Control | System.Windows.Forms.Keys.P)));
            this.PictureEditToolStripMenuItem.Size = new System.Drawing.Size(310, 22);
            this.PictureEditToolStripMenuItem.Text = "*Picture_Edit";
            // 
            // PictureEditStdAppToolStripMenuItem
            // 
            this.PictureEditStdAppToolStripMenuItem.Name = "PictureEditStdAppToolStripMenuItem";
            this.PictureEditStdAppToolStripMenuItem.ShortcutKeys = ((System.Windows.Forms.Keys)((System.Windows.Forms.Keys.Alt | System.Windows.Forms.Keys.P)));
            this.PictureEditStdAppToolStripMenuItem.Size = new System.Drawing.Size(310, 22);
            this.PictureEditStdAppToolStripMenuItem.Text = "*Picture_EditStdApp";
            // 
            // ToolStripSeparator19
            // 
            this.ToolStripSeparator19.Name = "ToolStripSeparator19";
            this.ToolStripSeparator19.Size = new System.Drawing.Size(307, 6);
            // 
            // PictureListToolStripMenuItem
            // 
            this.PictureListToolStripMenuItem.Name = "PictureListToolStripMenuItem";
            this.PictureListToolStripMenuItem.Size = new System.Drawing.Size(310, 22);
            this.PictureListToolStripMenuItem.Text = "*Picture_List";
            // 
            // PictureCopyToolStripMenuItem
            // 
            this.PictureCopyToolStripMenuItem.Name = "PictureCopyToolStripMenuItem";
            this.PictureCopyToolStripMenuItem.Size = new System.Drawing.Size(310, 22);
            this.PictureCopyToolStripMenuItem.Text = "*Picture_Copy";
            // 
            // PictureDeleteToolStripMenuItem
            // 
            this.PictureDeleteToolStripMenuItem.Name = "PictureDeleteToolStripMenuItem";
            this.PictureDeleteToolStripMenuItem.Size = new System.Drawing.Size(310, 22);
            this.PictureDeleteToolStripMenuItem.Text = "*Picture_Delete";
            // 
            // PictureFixFieldsToolStripMenuItem
            // 
            this.PictureFixFieldsToolStripMenuItem.Image = ((System.Drawing.Image)(resources.GetObject("PictureFixFieldsToolStripMenuItem.Image")));
            this.PictureFixFieldsToolStripMenuItem.Name = "PictureFixFieldsToolStripMenuItem";
            this.PictureFixFieldsToolStripMenuItem.Size = new System.Drawing.Size(310, 22);
            this.PictureFixFieldsToolStripMenuItem.Text = "*Picture_FixFields";
            // 
            // ToolStripSeparator36
            // 
            this.ToolStripSeparator36.Name = "ToolStripSeparator36";
            this.ToolStripSeparator36.Size = new System.Drawing.Size(307, 6);
            // 
            // PictureChangeNameToolStripMenuItem
            // 
            this.PictureChangeNameToolStripMenuItem.Name = "PictureChangeNameToolStripMenuItem";
            this.PictureChangeNameToolStripMenuItem.Size = new System.Drawing.Size(310, 22);
            this.PictureChangeNameToolStripMenuItem.Text = "*Picture_ChangeName";
            // 
            // PictureChangeSizeToolStripMenuItem
            // 
            this.PictureChangeSizeToolStripMenuItem.Image = ((System.Drawing.Image)(resources.GetObject("PictureChangeSizeToolStripMenuItem.Image")));
            this.PictureChangeSizeToolStripMenuItem.Name = "PictureChangeSizeToolStripMenuItem";
            this.PictureChangeSizeToolStripMenuItem.Size = new System.Drawing.Size(310, 22);
            this.PictureChangeSizeToolStripMenuItem.Text = "*Picture_ChangeSize";
            // 
            // ToolStripSeparator44
            // 
            this.ToolStripSeparator44.Name = "ToolStripSeparator44";
            this.ToolStripSeparator44.Size = new System.Drawing.Size(307, 6);
            // 
            // PictureInsertContainerToolStripMenuItem
            // 
            this.PictureInsertContainerToolStripMenuItem.Name = "PictureInsertContainerToolStripMenuItem";
            this.PictureInsertContainerToolStripMenuItem.Size = new System.Drawing.Size(310, 22);
            this.PictureInsertContainerToolStripMenuItem.Text = "*Picture_InsertContainer";
            // 
            // PictureRemoveContainerToolStripMenuItem
            // 
            this.PictureRemoveContainerToolStripMenuItem.Name = "PictureRemoveContainerToolStripMenuItem";
            this.PictureRemoveContainerToolStripMenuItem.Size = new System.Drawing.Size(310, 22);
            this.PictureRemoveContainerToolStripMenuItem.Text = "*Picture_RemoveContainer";
            // 
            // ToolStripSeparator20
            // 
            this.ToolStripSeparator20.Name = "ToolStripSeparator20";
            this.ToolStripSeparator20.Size = new System.Drawing.Size(307, 6);
            // 
            // PictureMirrorHorizontalToolStripMenuItem
            // 
            this.PictureMirrorHorizontalToolStripMenuItem.Image = global::ValvoTra.My.Resources.Resources._16x16_0021_Horizontal_spiegeln_1;
            this.PictureMirrorHorizontalToolStripMenuItem.Name = "PictureMirrorHorizontalToolStripMenuItem";
            this.PictureMirrorHorizontalToolStripMenuItem.Size = new System.Drawing.Size(310, 22);
            this.PictureMirrorHorizontalToolStripMenuItem.Text = "*Picture_Mirror_Horizontal";
            // 
            // PictureMirrorVerticalToolStripMenuItem
            // 
            this.PictureMirrorVerticalToolStripMenuItem.Image = global::ValvoTra.My.Resources.Resources._16x16_0020_Vertikal_spiegeln_1;
            this.PictureMirrorVerticalToolStripMenuItem.Name = "PictureMirrorVerticalToolStripMenuItem";
            this.PictureMirrorVerticalToolStripMenuItem.Size = new System.Drawing.Size(310, 22);
            this.PictureMirrorVerticalToolStripMenuItem.Text = "*Picture_Mirror_Vertical";
            // 
            // ToolStripSeparator29
            // 
            this.ToolStripSeparator29.Name = "ToolStripSeparator29";
            this.ToolStripSeparator29.Size = new System.Drawing.Size(307, 6);
            // 
            // PictureGesturesToolStripMenuItem
            // 
            this.PictureGesturesToolStripMenuItem.Name = "PictureGesturesToolStripMenuItem";
            this.PictureGesturesToolStripMenuItem.Size = new System.Drawing.Size(310, 22);
            this.PictureGesturesToolStripMenuItem.Text = "*Picture_Gestures";
            // 
            // PictureNavigationToolStripMenuItem
            // 
            this.PictureNavigationToolStripMenuItem.Image = ((System.Drawing.Image)(resources.GetObject("PictureNavigationToolStripMenuItem.Image")));
            this.PictureNavigationToolStripMenuItem.Name = "PictureNavigationToolStripMenuItem";
            this.PictureNavigationToolStripMenuItem.ShortcutKeys = ((System.Windows.Forms.Keys)(((System.Windows.Forms.Keys.Control | System.Windows.Forms.Keys.Shift)
                        | System.Windows.Forms.Keys.F7)));
            this.PictureNavigationToolStripMenuItem.Size = new System.Drawing.Size(310, 22);
            this.PictureNavigationToolStripMenuItem.Text = "*picture_Navigation";
            // 
            // ContainerGenerellToolStripMenuItem
            // 
            this.ContainerGenerellToolStripMenuItem.DropDownItems.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.Container_NewToolStripMenuItem,
            this.ContainerInsertInPictureToolStripMenuItem,
            this.ContainerRemovefromPictureToolStripMenuItem,
            this.ContainerEditBackGroundPictureToolStripMenuItem,
            this.ContainerEditBackGroundPictureStdAppToolStripMenuItem,
            this.ToolStripSeparator22,
            this.ContainerListToolStripMenuItem,
            this.ContainerCopyToolStripMenuItem,
            this.ContainerDeleteToolStripMenuItem,
            this.ToolStripSeparator14,
            this.ContainerChangeNameToolStripMenuItem,
            this.ContainerChangeSizeToolStripMenuItem,
            this.ToolStripSeparator21,
            this.ContainerMirrorHorizontalToolStripMenuItem,
            this.ContainerMirrorVerticalToolStripMenuItem});
            this.ContainerGenerellToolStripMenuItem.Enabled = false;
            this.ContainerGenerellToolStripMenuItem.Name = "ContainerGenerellToolStripMenuItem";
            this.ContainerGenerellToolStripMenuItem.Size = new System.Drawing.Size(124, 20);
            this.ContainerGenerellToolStripMenuItem.Text = "*Container_Generell";
            // 
            // Container_NewToolStripMenuItem
            // 
            this.Container_NewToolStripMenuItem.Image = global::ValvoTra.My.Resources.Resources.Container_Neu_16_16;
            this.Container_NewToolStripMenuItem.Name = "Container_NewToolStripMenuItem";
            this.Container_NewToolStripMenuItem.Size = new System.Drawing.Size(297, 22);
            this.Container_NewToolStripMenuItem.Text = "*Container_New";
            // 
            // ContainerInsertInPictureToolStripMenuItem
            // 
            this.ContainerInsertInPictureToolStripMenuItem.Name = "ContainerInsertInPictureToolStripMenuItem";
            this.ContainerInsertInPictureToolStripMenuItem.Size = new System.Drawing.Size(297, 22);
            this.ContainerInsertInPictureToolStripMenuItem.Text = "*Container_Insert_In_Picture";
            this.ContainerInsertInPictureToolStripMenuItem.Visible = false;
            // 
            // ContainerRemovefromPictureToolStripMenuItem
            // 
            this.ContainerRemovefromPictureToolStripMenuItem.Name = "ContainerRemovefromPictureToolStripMenuItem";
            this.ContainerRemovefromPictureToolStripMenuItem.Size = new System.Drawing.Size(297, 22);
            this.ContainerRemovefromPictureToolStripMenuItem.Text = "*Container_Remove_from_Picture";
            this.ContainerRemovefromPictureToolStripMenuItem.Visible = false;
            // 
            // ContainerEditBackGroundPictureToolStripMenuItem
            // 
            this.ContainerEditBackGroundPictureToolStripMenuItem.Name = "ContainerEditBackGroundPictureToolStripMenuItem";
            this.ContainerEditBackGroundPictureToolStripMenuItem.Size = new System.Drawing.Size(297, 22);
            this.ContainerEditBackGroundPictureToolStripMenuItem.Text = "*Container_EditBackGroundPicture";
            // 
            // ContainerEditBackGroundPictureStdAppToolStripMenuItem
            // 
            this.ContainerEditBackGroundPictureStdAppToolStripMenuItem.Name = "ContainerEditBackGroundPictureStdAppToolStripMenuItem";
            this.ContainerEditBackGroundPictureStdAppToolStripMenuItem.Size = new System.Drawing.Size(297, 22);
            this.ContainerEditBackGroundPictureStdAppToolStripMenuItem.Text = "*Container_EditBackGroundPictureStdApp";
            // 
            // ToolStripSeparator22
            // 
            this.ToolStripSeparator22.Name = "ToolStripSeparator22";
            this.ToolStripSeparator22.Size = new System.Drawing.Size(294, 6);
            // 
            // ContainerListToolStripMenuItem
            // 
            this.ContainerListToolStripMenuItem.Name = "ContainerListToolStripMenuItem";
            this.ContainerListToolStripMenuItem.Size = new System.Drawing.Size(297, 22);
            this.ContainerListToolStripMenuItem.Text = "*Container_List";
            // 
            // ContainerCopyToolStripMenuItem
            // 
            this.ContainerCopyToolStripMenuItem.Name = "ContainerCopyToolStripMenuItem";
            this.ContainerCopyToolStripMenuItem.Size = new System.Drawing.Size(297, 22);
            this.ContainerCopyToolStripMenuItem.Text = "*Container_Copy";
            // 
            // ContainerDeleteToolStripMenuItem
            // 
            this.ContainerDeleteToolStripMenuItem.Image = global::ValvoTra.My.Resources.Resources.Container_Löschen_16_16;
            this.ContainerDeleteToolStripMenuItem.Name = "ContainerDeleteToolStripMenuItem";
            this.ContainerDeleteToolStripMenuItem.Size = new System.Drawing.Size(297, 22);
            this.ContainerDeleteToolStripMenuItem.Text = "*Container_Delete";
            // 
            // ToolStripSeparator14
            // 
            this.ToolStripSeparator14.Name = "ToolStripSeparator14";
            this.ToolStripSeparator14.Size = new System.Drawing.Size(294, 6);
            // 
            // ContainerChangeNameToolStripMenuItem
            // 
            this.ContainerChangeNameToolStripMenuItem.Name = "ContainerChangeNameToolStripMenuItem";
            this.ContainerChangeNameToolStripMenuItem.Size = new System.Drawing.Size(297, 22);
            this.ContainerChangeNameToolStripMenuItem.Text = "*Container_Change_Name";
            // 
            // ContainerChangeSizeToolStripMenuItem
            // 
            this.ContainerChangeSizeToolStripMenuItem.Name = "ContainerChangeSizeToolStripMenuItem";
            this.ContainerChangeSizeToolStripMenuItem.Size = new System.Drawing.Size(297, 22);
            this.ContainerChangeSizeToolStripMenuItem.Text = "*Container_ChangeSize";
            // 
            // ToolStripSeparator21
            // 
            this.ToolStripSeparator21.Name = "ToolStripSeparator21";
            this.ToolStripSeparator21.Size = new System.Drawing.Size(294, 6);
            // 
            // ContainerMirrorHorizontalToolStripMenuItem
            // 
            this.ContainerMirrorHorizontalToolStripMenuItem.Image = ((System.Drawing.Image)(resources.GetObject("ContainerMirrorHorizontalToolStripMenuItem.Image")));
            this.ContainerMirrorHorizontalToolStripMenuItem.Name = "ContainerMirrorHorizontalToolStripMenuItem";
            this.ContainerMirrorHorizontalToolStripMenuItem.Size = new System.Drawing.Size(297, 22);
            this.ContainerMirrorHorizontalToolStripMenuItem.Text = "*Container_Mirror_Horizontal";
            // 
            // ContainerMirrorVerticalToolStripMenuItem
            // 
            this.ContainerMirrorVerticalToolStripMenuItem.Image = ((System.Drawing.Image)(resources.GetObject("ContainerMirrorVerticalToolStripMenuItem.Image")));
            this.ContainerMirrorVerticalToolStripMenuItem.Name = "ContainerMirrorVerticalToolStripMenuItem";
            this.ContainerMirrorVerticalToolStripMenuItem.Size = new System.Drawing.Size(297, 22);
            this.ContainerMirrorVerticalToolStripMenuItem.Text = "*Container_Mirror_Vertical";
            // 
            // LayerGenerellToolStripMenuItem
            // 
            this.LayerGenerellToolStripMenuItem.DropDownItems.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.Layer0ToolStripMenuItem,
            this.Layer1ToolStripMenuItem,
            this.Layer2ToolStripMenuItem,
            this.Layer3ToolStripMenuItem,
            this.Layer4ToolStripMenuItem,
            this.Layer5ToolStripMenuItem,
            this.Layer6ToolStripMenuItem,
            this.Layer7ToolStripMenuItem,
            this.Layer8ToolStripMenuItem,
            this.Layer9ToolStripMenuItem,
            this.Layer10ToolStripMenuItem,
            this.Layer11ToolStripMenuItem,
            this.Layer12ToolStripMenuItem,
            this.Layer13ToolStripMenuItem,
            this.Layer14ToolStripMenuItem,
            this.Layer15ToolStripMenuItem,
            this.ToolStripSeparator23,
            this.LayerAllToolStripMenuItem,
            this.LayerAllOffToolStripMenuItem,
            this.ToolStripSeparator43,
            this.LayereigenschaftenToolStripMenuItem});
            this.LayerGenerellToolStripMenuItem.Enabled = false;
            this.LayerGenerellToolStripMenuItem.Name = "LayerGenerellToolStripMenuItem";
            this.LayerGenerellToolStripMenuItem.Size = new System.Drawing.Size(100, 20);
            this.LayerGenerellToolStripMenuItem.Text = "*Layer_Generell";
            // 
            // Layer0ToolStripMenuItem
            // 
            this.Layer0ToolStripMenuItem.Name = "Layer0ToolStripMenuItem";
            this.Layer0ToolStripMenuItem.Size = new System.Drawing.Size(165, 22);
            this.Layer0ToolStripMenuItem.Text = "*Layer_0";
            // 
            // Layer1ToolStripMenuItem
            // 
            this.Layer1ToolStripMenuItem.Checked = true;
            this.Layer1ToolStripMenuItem.CheckState = System.Windows.Forms.CheckState.Checked;
            this.Layer1ToolStripMenuItem.Name = "Layer1ToolStripMenuItem";
            this.Layer1ToolStripMenuItem.Size = new System.Drawing.Size(165, 22);
            this.Layer1ToolStripMenuItem.Text = "*Layer_1";
            // 
            // Layer2ToolStripMenuItem
            // 
            this.Layer2ToolStripMenuItem.Checked = true;
            this.Layer2ToolStripMenuItem.CheckState = System.Windows.Forms.CheckState.Checked;
            this.Layer2ToolStripMenuItem.Name = "Layer2ToolStripMenuItem";
            this.Layer2ToolStripMenuItem.Size = new System.Drawing.Size(165, 22);
            this.Layer2ToolStripMenuItem.Text = "*Layer_2";
            // 
            // Layer3ToolStripMenuItem
            // 
            this.Layer3ToolStripMenuItem.Checked = true;
            this.Layer3ToolStripMenuItem.CheckState = System.Windows.Forms.CheckState.Checked;
            this.Layer3ToolStripMenuItem.Name = "Layer3ToolStripMenuItem";
            this.Layer3ToolStripMenuItem.Size = new System.Drawing.Size(165, 22);
            this.Layer3ToolStripMenuItem.Text = "*Layer_3";
            // 
            // Layer4ToolStripMenuItem
            // 
            this.Layer4ToolStripMenuItem.Checked = true;
            this.Layer4ToolStripMenuItem.CheckState = System.Windows.Forms.CheckState.Checked;
            this.Layer4ToolStripMenuItem.Name = "Layer4ToolStripMenuItem";
            this.Layer4ToolStripMenuItem.Size = new System.Drawing.Size(165, 22);
            this.Layer4ToolStripMenuItem.Text = "*Layer_4";
            // 
            // Layer5ToolStripMenuItem
            // 
            this.Layer5ToolStripMenuItem.Checked = true;
            this.Layer5ToolStripMenuItem.CheckState = System.Windows.Forms.CheckState.Checked;
            this.Layer5ToolStripMenuItem.Name = "Layer5ToolStripMenuItem";
            this.Layer5ToolStripMenuItem.Size = new System.Drawing.Size(165, 22);
            this.Layer5ToolStripMenuItem.Text = "*Layer_5";
            // 
            // Layer6ToolStripMenuItem
            // 
            this.Layer6ToolStripMenuItem.Checked = true;
            this.Layer6ToolStripMenuItem.CheckState = System.Windows.Forms.CheckState.Checked;
            this.Layer6ToolStripMenuItem.Name = "Layer6ToolStripMenuItem";
            this.Layer6ToolStripMenuItem.Size = new System.Drawing.Size(165, 22);
            this.Layer6ToolStripMenuItem.Text = "*Layer_6";
            // 
            // Layer7ToolStripMenuItem
            // 
            this.Layer7ToolStripMenuItem.Checked = true;
            this.Layer7ToolStripMenuItem.CheckState = System.Windows.Forms.CheckState.Checked;
            this.Layer7ToolStripMenuItem.Name = "Layer7ToolStripMenuItem";
            this.Layer7ToolStripMenuItem.Size = new System.Drawing.Size(165, 22);
            this.Layer7ToolStripMenuItem.Text = "*Layer_7";
            // 
            // Layer8ToolStripMenuItem
            // 
            this.Layer8ToolStripMenuItem.Checked = true;
            this.Layer8ToolStripMenuItem.CheckState = System.Windows.Forms.CheckState.Checked;
            this.Layer8ToolStripMenuItem.Name = "Layer8ToolStripMenuItem";
            this.Layer8ToolStripMenuItem.Size = new System.Drawing.Size(165, 22);
            this.Layer8ToolStripMenuItem.Text = "*Layer_8";
            // 
            // Layer9ToolStripMenuItem
            // 
            this.Layer9ToolStripMenuItem.Checked = true;
            this.Layer9ToolStripMenuItem.CheckState = System.Windows.Forms.CheckState.Checked;
            this.Layer9ToolStripMenuItem.Name = "Layer9ToolStripMenuItem";
            this.Layer9ToolStripMenuItem.Size = new System.Drawing.Size(165, 22);
            this.Layer9ToolStripMenuItem.Text = "*Layer_9";
            // 
            // Layer10ToolStripMenuItem
            // 
            this.Layer10ToolStripMenuItem.Checked = true;
            this.Layer10ToolStripMenuItem.CheckState = System.Windows.Forms.CheckState.Checked;
            this.Layer10ToolStripMenuItem.Name = "Layer10ToolStripMenuItem";
            this.Layer10ToolStripMenuItem.Size = new System.Drawing.Size(165, 22);
            this.Layer10ToolStripMenuItem.Text = "*Layer_10";
            // 
            // Layer11ToolStripMenuItem
            // 
            this.Layer11ToolStripMenuItem.Checked = true;
            this.Layer11ToolStripMenuItem.CheckState = System.Windows.Forms.CheckState.Checked;
            this.Layer11ToolStripMenuItem.Name = "Layer11ToolStripMenuItem";
            this.Layer11ToolStripMenuItem.Size = new System.Drawing.Size(165, 22);
            this.Layer11ToolStripMenuItem.Text = "*Layer_11";
            // 
            // Layer12ToolStripMenuItem
            // 
            this.Layer12ToolStripMenuItem.Checked = true;
            this.Layer12ToolStripMenuItem.CheckState = System.Windows.Forms.CheckState.Checked;
            this.Layer12ToolStripMenuItem.Name = "Layer12ToolStripMenuItem";
            this.Layer12ToolStripMenuItem.Size = new System.Drawing.Size(165, 22);
            this.Layer12ToolStripMenuItem.Text = "*Layer_12";
            // 
            // Layer13ToolStripMenuItem
            // 
            this.Layer13ToolStripMenuItem.Checked = true;
            this.Layer13ToolStripMenuItem.CheckState = System.Windows.Forms.CheckState.Checked;
            this.Layer13ToolStripMenuItem.Name = "Layer13ToolStripMenuItem";
            this.Layer13ToolStripMenuItem.Size = new System.Drawing.Size(165, 22);
            this.Layer13ToolStripMenuItem.Text = "*Layer_13";
            // 
            // Layer14ToolStripMenuItem
            // 
            this.Layer14ToolStripMenuItem.Checked = true;
            this.Layer14ToolStripMenuItem.CheckState = System.Windows.Forms.CheckState.Checked;
            this.Layer14ToolStripMenuItem.Name = "Layer14ToolStripMenuItem";
            this.Layer14ToolStripMenuItem.Size = new System.Drawing.Size(165, 22);
            this.Layer14ToolStripMenuItem.Text = "*Layer_14";
            // 
            // Layer15ToolStripMenuItem
            // 
            this.Layer15ToolStripMenuItem.Checked = true;
            this.Layer15ToolStripMenuItem.CheckState = System.Windows.Forms.CheckState.Checked;
            this.Layer15ToolStripMenuItem.Name = "Layer15ToolStripMenuItem";
            this.Layer15ToolStripMenuItem.Size = new System.Drawing.Size(165, 22);
            this.Layer15ToolStripMenuItem.Text = "*Layer_15";
            // 
            // ToolStripSeparator23
            // 
            this.ToolStripSeparator23.Name = "ToolStripSeparator23";
            this.ToolStripSeparator23.Size = new System.Drawing.Size(162, 6);
            // 
            // LayerAllToolStripMenuItem
            // 
            this.LayerAllToolStripMenuItem.Name = "LayerAllToolStripMenuItem";
            this.LayerAllToolStripMenuItem.Size = new System.Drawing.Size(165, 22);
            this.LayerAllToolStripMenuItem.Text = "*Layer_All";
            // 
            // LayerAllOffToolStripMenuItem
            // 
            this.LayerAllOffToolStripMenuItem.Name = "LayerAllOffToolStripMenuItem";
            this.LayerAllOffToolStripMenuItem.Size = new System.Drawing.Size(165, 22);
            this.LayerAllOffToolStripMenuItem.Text = "*Layer_AllOff";
            // 
            // ToolStripSeparator43
            // 
            this.ToolStripSeparator43.Name = "ToolStripSeparator43";
            this.ToolStripSeparator43.Size = new System.Drawing.Size(162, 6);
            // 
            // LayereigenschaftenToolStripMenuItem
            // 
            this.LayereigenschaftenToolStripMenuItem.Name = "LayereigenschaftenToolStripMenuItem";
            this.LayereigenschaftenToolStripMenuItem.Size = new System.Drawing.Size(165, 22);
            this.LayereigenschaftenToolStripMenuItem.Text = "*Layer_Properties";
            // 
            // FieldGenerellToolStripMenuItem
            // 
            this.FieldGenerellToolStripMenuItem.DropDownItems.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.FieldNewToolStripMenuItem,
            this.FieldCopytoClipToolStripMenuItem,
            this.FieldCutToolStripMenuItem,
            this.FieldPastefromClipboardToolStripMenuItem,
            this.FieldCopyDirectToolStripMenuItem,
            this.FrmFieldMoveDuplicateToolStripMenuItem,
            this.FieldDeleteToolStripMenuItem,
            this.ToolStripSeparator46,
            this.FieldUndoToolStripMenuItem,
            this.FieldRedoToolStripMenuItem,
            this.ToolStripSeparator24,
            this.field_SelectAll,
            this.field_InvertSelection,
            this.ToolStripSeparator50,
            this.FieldBurnInToolStripMenuItem,
            this.FieldSearchToolStripMenuItem,
            this.FieldCountToolStripMenuItem,
            this.FieldNumberingToolStripMenuItem,
            this.FieldPropertiesToolStripMenuItem,
            this.FieldStylesToolStripMenuItem,
            this.ToolStripSeparator26,
            this.FieldSaveasContainerToolStripMenuItem,
            this.ToolStripSeparator25,
            this.FieldMacroSaveToolStripMenuItem,
            this.FieldMacroLoadToolStripMenuItem,
            this.FieldMacroDeleteToolStripMenuItem,
            this.ToolStripSeparator27,
            this.SymbolManager_Aufruf_ToolStripMenuItem});
            this.FieldGenerellToolStripMenuItem.Enabled = false;
            this.FieldGenerellToolStripMenuItem.Name = "FieldGenerellToolStripMenuItem";
            this.FieldGenerellToolStripMenuItem.Size = new System.Drawing.Size(97, 20);
            this.FieldGenerellToolStripMenuItem.Text = "*Field_Generell";
            // 
            // FieldNewToolStripMenuItem
            // 
            this.FieldNewToolStripMenuItem.DropDownItems.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.FieldtypedezimalToolStripMenuItem,
            this.FieldtypeschalterToolStripMenuItem,
            this.FieldtypetasterToolStripMenuItem,
            this.FieldtypebitschalterToolStripMenuItem,
            this.FieldtypemeldetextToolStripMenuItem,
            this.FieldtypeanalogbalkenToolStripMenuItem,
            this.FieldtypezeitToolStripMenuItem,
            this.FieldtypedatumToolStripMenuItem,
            this.FieldtypeTimelineToolStripMenuItem,
            this.FieldtypeasciistringToolStripMenuItem,
            this.FieldtypekreiszeigerToolStripMenuItem,
            this.FieldtypebezeichnungToolStripMenuItem,
            this.ToolStripSeparator37,
            this.FieldtypemenuToolStripMenuItem,
            this.FieldtypemenüschalterToolStripMenuItem,
            this.FieldtypeapplikationendeToolStripMenuItem,
            this.FieldtypeaufrufToolStripMenuItem,
            this.FieldtyperezeptToolStripMenuItem,
            this.FieldtypereportsToolStripMenuItem,
            this.ToolStripSeparator38,
            this.FieldtypeformfarbschalterToolStripMenuItem,
            this.FieldtypesymbolanimationToolStripMenuItem,
            this.FieldtypetabelleToolStripMenuItem,
            this.FielddiagramsToolStripMenuItem,
            this.FieldtypelinienanimationToolStripMenuItem,
            this.FieldtypeproformatToolStripMenuItem,
            this.FieldtypebildformatToolStripMenuItem,
            this.FieldtypetastentransferToolStripMenuItem,
            this.FieldtypeprotokollblockToolStripMenuItem,
            this.FieldtypemediaToolStripMenuItem,
            this.FieldtypelinienschreiberToolStripMenuItem,
            this.FieldtypeskalaToolStripMenuItem,
            this.FieldtypeDBProviderToolStripMenuItem,
            this.FieldtypesystemfeldToolStripMenuItem});
            this.FieldNewToolStripMenuItem.Image = ((System.Drawing.Image)(resources.GetObject("FieldNewToolStripMenuItem.Image")));
            this.FieldNewToolStripMenuItem.Name = "FieldNewToolStripMenuItem";
            this.FieldNewToolStripMenuItem.Size = new System.Drawing.Size(230, 22);
            this.FieldNewToolStripMenuItem.Text = "*Field_New";
            // 
            // FieldtypedezimalToolStripMenuItem
            // 
            this.FieldtypedezimalToolStripMenuItem.Image = global::ValvoTra.My.Resources.Resources._16_16_Dezimalfeld;
            this.FieldtypedezimalToolStripMenuItem.Name = "FieldtypedezimalToolStripMenuItem";
            this.FieldtypedezimalToolStripMenuItem.Size = new System.Drawing.Size(228, 22);
            this.FieldtypedezimalToolStripMenuItem.Text = "*field_type_dezimal";
            // 
            // FieldtypeschalterToolStripMenuItem
            // 
            this.FieldtypeschalterToolStripMenuItem.Image = global::ValvoTra.My.Resources.Resources._16_16_Schalter;
            this.FieldtypeschalterToolStripMenuItem.Name = "FieldtypeschalterToolStripMenuItem";
            this.FieldtypeschalterToolStripMenuItem.Size = new System.Drawing.Size(228, 22);
            this.FieldtypeschalterToolStripMenuItem.Text = "*field_type_schalter";
            // 
            // FieldtypetasterToolStripMenuItem
            // 
            this.FieldtypetasterToolStripMenuItem.Image = global::ValvoTra.My.Resources.Resources._16_16_Taster;
            this.FieldtypetasterToolStripMenuItem.Name = "FieldtypetasterToolStripMenuItem";
            this.FieldtypetasterToolStripMenuItem.Size = new System.Drawing.Size(228, 22);
            this.FieldtypetasterToolStripMenuItem.Text = "*field_type_taster";
            // 
            // FieldtypebitschalterToolStripMenuItem
            // 
            this.FieldtypebitschalterToolStripMenuItem.Image = global::ValvoTra.My.Resources.Resources._16_16_Bitschalter;
            this.FieldtypebitschalterToolStripMenuItem.Name = "FieldtypebitschalterToolStripMenuItem";
            this.FieldtypebitschalterToolStripMenuItem.Size = new System.Drawing.Size(228, 22);
            this.FieldtypebitschalterToolStripMenuItem.Text = "*field_type_bitschalter";
            // 
            // FieldtypemeldetextToolStripMenuItem
            // 
            this.FieldtypemeldetextToolStripMenuItem.Image = global::ValvoTra.My.Resources.Resources._16_16_Meldetext;
            this.FieldtypemeldetextToolStripMenuItem.Name = "FieldtypemeldetextToolStripMenuItem";
            this.FieldtypemeldetextToolStripMenuItem.Size = new System.Drawing.Size(228, 22);
            this.FieldtypemeldetextToolStripMenuItem.Text = "*field_type_meldetext";
            // 
            // FieldtypeanalogbalkenToolStripMenuItem
            // 
            this.FieldtypeanalogbalkenToolStripMenuItem.Image = global::ValvoTra.My.Resources.Resources._16_16_Analogbalken;
            this.FieldtypeanalogbalkenToolStripMenuItem.Name = "FieldtypeanalogbalkenToolStripMenuItem";
            this.FieldtypeanalogbalkenToolStripMenuItem.Size = new System.Drawing.Size(228, 22);
            this.FieldtypeanalogbalkenToolStripMenuItem.Text = "*field_type_analogbalken";
            // 
            // FieldtypezeitToolStripMenuItem
            // 
            this.FieldtypezeitToolStripMenuItem.Image = global::ValvoTra.My.Resources.Resources._16_16_Zeit;
            this.FieldtypezeitToolStripMenuItem.Name = "FieldtypezeitToolStripMenuItem";
            this.FieldtypezeitToolStripMenuItem.Size = new System.Drawing.Size(228, 22);
            this.FieldtypezeitToolStripMenuItem.Text = "*field_type_zeit";
            // 
            // FieldtypedatumToolStripMenuItem
            // 
            this.FieldtypedatumToolStripMenuItem.Image = global::ValvoTra.My.Resources.Resources._16_16_Datum;
            this.FieldtypedatumToolStripMenuItem.Name = "FieldtypedatumToolStripMenuItem";
            this.FieldtypedatumToolStripMenuItem.Size = new System.Drawing.Size(228, 22);
            this.FieldtypedatumToolStripMenuItem.Text = "*field_type_datum";
            // 
            // FieldtypeTimelineToolStripMenuItem
            // 
            this.FieldtypeTimelineToolStripMenuItem.Image = global::ValvoTra.My.Resources.Resources.Zeitleiste_a_20;
            this.FieldtypeTimelineToolStripMenuItem.Name = "FieldtypeTimelineToolStripMenuItem";
            this.FieldtypeTimelineToolStripMenuItem.Size = new System.Drawing.Size(228, 22);
            this.FieldtypeTimelineToolStripMenuItem.Text = "*Field_type_Timeline";
            // 
            // FieldtypeasciistringToolStripMenuItem
            // 
            this.FieldtypeasciistringToolStripMenuItem.Image = global::ValvoTra.My.Resources.Resources._16_16_ASCII_Zeichenkette;
            this.FieldtypeasciistringToolStripMenuItem.Name = "FieldtypeasciistringToolStripMenuItem";
            this.FieldtypeasciistringToolStripMenuItem.Size = new System.Drawing.Size(228, 22);
            this.FieldtypeasciistringToolStripMenuItem.Text = "*field_type_asciistring";
            // 
            // FieldtypekreiszeigerToolStripMenuItem
            // 
            this.FieldtypekreiszeigerToolStripMenuItem.Image = global::ValvoTra.My.Resources.Resources._16_16_Kreiszeiger;
            this.FieldtypekreiszeigerToolStripMenuItem.Name = "FieldtypekreiszeigerToolStripMenuItem";
            this.FieldtypekreiszeigerToolStripMenuItem.Size = new System.Drawing.Size(228, 22);
            this.FieldtypekreiszeigerToolStripMenuItem.Text = "*field_type_kreiszeiger";
            // 
            // FieldtypebezeichnungToolStripMenuItem
            // 
            this.FieldtypebezeichnungToolStripMenuItem.Image = global::ValvoTra.My.Resources.Resources._16_16_Bezeichnung;
            this.FieldtypebezeichnungToolStripMenuItem.Name = "FieldtypebezeichnungToolStripMenuItem";
            this.FieldtypebezeichnungToolStripMenuItem.Size = new System.Drawing.Size(228, 22);
            this.FieldtypebezeichnungToolStripMenuItem.Text = "*field_type_bezeichnung";
            // 
            // ToolStripSeparator37
            // 
            this.ToolStripSeparator37.Name = "ToolStripSeparator37";
            this.ToolStripSeparator37.Size = new System.Drawing.Size(225, 6);
            // 
            // FieldtypemenuToolStripMenuItem
            // 
            this.FieldtypemenuToolStripMenuItem.Image = global::ValvoTra.My.Resources.Resources._16_16_Menüfeld;
            this.FieldtypemenuToolStripMenuItem.Name = "FieldtypemenuToolStripMenuItem";
            this.FieldtypemenuToolStripMenuItem.Size = new System.Drawing.Size(228, 22);
            this.FieldtypemenuToolStripMenuItem.Text = "*field_type_menu";
            // 
            // FieldtypemenüschalterToolStripMenuItem
            // 
            this.FieldtypemenüschalterToolStripMenuItem.Image = global::ValvoTra.My.Resources.Resources._16_16_Menüschalter;
            this.FieldtypemenüschalterToolStripMenuItem.Name = "FieldtypemenüschalterToolStripMenuItem";
            this.FieldtypemenüschalterToolStripMenuItem.Size = new System.Drawing.Size(228, 22);
            this.FieldtypemenüschalterToolStripMenuItem.Text = "*field_type_menüschalter";
            // 
            // FieldtypeapplikationendeToolStripMenuItem
            // 
            this.FieldtypeapplikationendeToolStripMenuItem.Image = global::ValvoTra.My.Resources.Resources._16_16_Applikation_Ende;
            this.FieldtypeapplikationendeToolStripMenuItem.Name = "FieldtypeapplikationendeToolStripMenuItem";
            this.FieldtypeapplikationendeToolStripMenuItem.Size = new System.Drawing.Size(228, 22);
            this.FieldtypeapplikationendeToolStripMenuItem.Text = "*field_type_applikationende";
            // 
            // FieldtypeaufrufToolStripMenuItem
            // 
            this.FieldtypeaufrufToolStripMenuItem.Image = global::ValvoTra.My.Resources.Resources._16_16_Aufruf;
            this.FieldtypeaufrufToolStripMenuItem.Name = "FieldtypeaufrufToolStripMenuItem";
            this.FieldtypeaufrufToolStripMenuItem.Size = new System.Drawing.Size(228, 22);
            this.FieldtypeaufrufToolStripMenuItem.Text = "*field_type_aufruf";
            // 
            // FieldtyperezeptToolStripMenuItem
            // 
            this.FieldtyperezeptToolStripMenuItem.DropDownItems.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.FieldrezeptrezeptladenToolStripMenuItem,
            this.FieldrezeptrezeptspeichernToolStripMenuItem,
            this.FieldrezeptrezeptlöschenToolStripMenuItem});
            this.FieldtyperezeptToolStripMenuItem.Name = "FieldtyperezeptToolStripMenuItem";
            this.FieldtyperezeptToolStripMenuItem.Size = new System.Drawing.Size(228, 22);
            this.FieldtyperezeptToolStripMenuItem.Text = "*field_rezept";
            // 
            // FieldrezeptrezeptladenToolStripMenuItem
            // 
            this.FieldrezeptrezeptladenToolStripMenuItem.Image = global::ValvoTra.My.Resources.Resources._16_16_Rezept_laden;
            this.FieldrezeptrezeptladenToolStripMenuItem.Name = "FieldrezeptrezeptladenToolStripMenuItem";
            this.FieldrezeptrezeptladenToolStripMenuItem.Size = new System.Drawing.Size(227, 22);
            this.FieldrezeptrezeptladenToolStripMenuItem.Text = "*field_rezept_rezeptladen";
            // 
            // FieldrezeptrezeptspeichernToolStripMenuItem
            // 
            this.FieldrezeptrezeptspeichernToolStripMenuItem.Image = global::ValvoTra.My.Resources.Resources._16_16_Rezept_speichern;
            this.FieldrezeptrezeptspeichernToolStripMenuItem.Name = "FieldrezeptrezeptspeichernToolStripMenuItem";
            this.FieldrezeptrezeptspeichernToolStripMenuItem.Size = new System.Drawing.Size(227, 22);
            this.FieldrezeptrezeptspeichernToolStripMenuItem.Text = "*field_rezept_rezeptspeichern";
            // 
            // FieldrezeptrezeptlöschenToolStripMenuItem
            // 
            this.FieldrezeptrezeptlöschenToolStripMenuItem.Image = global::ValvoTra.My.Resources.Resources._16_16_Rezept_löschen;
            this.FieldrezeptrezeptlöschenToolStripMenuItem.Name = "FieldrezeptrezeptlöschenToolStripMenuItem";
            this.FieldrezeptrezeptlöschenToolStripMenuItem.Size = new System.Drawing.Size(227, 22);
            this.FieldrezeptrezeptlöschenToolStripMenuItem.Text = "*field_rezept_rezeptlöschen";
            // 
            // FieldtypereportsToolStripMenuItem
            // 
            this.FieldtypereportsToolStripMenuItem.DropDownItems.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.FieldreporttextToolStripMenuItem,
            this.FieldreportdbToolStripMenuItem,
            this.FieldtypemeldestatistikToolStripMenuItem,
            this.FieldtypelogviewToolStripMenuItem});
            this.FieldtypereportsToolStripMenuItem.Name = "FieldtypereportsToolStripMenuItem";
            this.FieldtypereportsToolStripMenuItem.Size = new System.Drawing.Size(228, 22);
            this.FieldtypereportsToolStripMenuItem.Text = "*field_reports";
            // 
            // FieldreporttextToolStripMenuItem
            // 
            this.FieldreporttextToolStripMenuItem.Image = global::ValvoTra.My.Resources.Resources._16_16_Meldereport;
            this.FieldreporttextToolStripMenuItem.Name = "FieldreporttextToolStripMenuItem";
            this.FieldreporttextToolStripMenuItem.Size = new System.Drawing.Size(208, 22);
            this.FieldreporttextToolStripMenuItem.Text = "*field_report_text";
            // 
            // FieldreportdbToolStripMenuItem
            // 
            this.FieldreportdbToolStripMenuItem.Image = global::ValvoTra.My.Resources.Resources._16_16_DB_Report;
            this.FieldreportdbToolStripMenuItem.Name = "FieldreportdbToolStripMenuItem";
            this.FieldreportdbToolStripMenuItem.Size = new System.Drawing.Size(208, 22);
            this.FieldreportdbToolStripMenuItem.Text = "*field_report_db";
            // 
            // FieldtypemeldestatistikToolStripMenuItem
            // 
            this.FieldtypemeldestatistikToolStripMenuItem.Image = global::ValvoTra.My.Resources.Resources._16_16_Meldestatistik;
            this.FieldtypemeldestatistikToolStripMenuItem.Name = "FieldtypemeldestatistikToolStripMenuItem";
            this.FieldtypemeldestatistikToolStripMenuItem.Size = new System.Drawing.Size(208, 22);
            this.FieldtypemeldestatistikToolStripMenuItem.Text = "*field_type_meldestatistik";
            // 
            // FieldtypelogviewToolStripMenuItem
            // 
            this.FieldtypelogviewToolStripMenuItem.Image = global::ValvoTra.My.Resources.Resources._16x16_Reportfeld;
            this.FieldtypelogviewToolStripMenuItem.Name = "FieldtypelogviewToolStripMenuItem";
            this.FieldtypelogviewToolStripMenuItem.Size = new System.Drawing.Size(208, 22);
            this.FieldtypelogviewToolStripMenuItem.Text = "*field_type_logview";
            // 
            // ToolStripSeparator38
            // 
            this.ToolStripSeparator38.Name = "ToolStripSeparator38";
            this.ToolStripSeparator38.Size = new System.Drawing.Size(225, 6);
            // 
            // FieldtypeformfarbschalterToolStripMenuItem
            // 
            this.FieldtypeformfarbschalterToolStripMenuItem.Image = global::ValvoTra.My.Resources.Resources._16_16_Form_Farbschalter;
            this.FieldtypeformfarbschalterToolStripMenuItem.Name = "FieldtypeformfarbschalterToolStripMenuItem";
            this.FieldtypeformfarbschalterToolStripMenuItem.Size = new System.Drawing.Size(228, 22);
            this.FieldtypeformfarbschalterToolStripMenuItem.Text = "*field_type_formfarbschalter";
            // 
            // FieldtypesymbolanimationToolStripMenuItem
            // 
            this.FieldtypesymbolanimationToolStripMenuItem.Image = global::ValvoTra.My.Resources.Resources._16_16_Symbolanimation;
            this.FieldtypesymbolanimationToolStripMenuItem.Name = "FieldtypesymbolanimationToolStripMenuItem";
            this.FieldtypesymbolanimationToolStripMenuItem.Size = new System.Drawing.Size(228, 22);
            this.FieldtypesymbolanimationToolStripMenuItem.Text = "*field_type_symbolanimation";
            // 
            // FieldtypetabelleToolStripMenuItem
            // 
            this.FieldtypetabelleToolStripMenuItem.Image = global::ValvoTra.My.Resources.Resources._16_16_Tabelle;
            this.FieldtypetabelleToolStripMenuItem.Name = "FieldtypetabelleToolStripMenuItem";
            this.FieldtypetabelleToolStripMenuItem.Size = new System.Drawing.Size(228, 22);
            this.FieldtypetabelleToolStripMenuItem.Text = "*field_type_tabelle";
            // 
            // FielddiagramsToolStripMenuItem
            // 
            this.FielddiagramsToolStripMenuItem.DropDownItems.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.FieldtypeChartToolStripMenuItem1,
            this.FieldtypeliniendiagrammToolStripMenuItem});
            this.FielddiagramsToolStripMenuItem.Image = global::ValvoTra.My.Resources.Resources._16_16_Liniendiagramm;
            this.FielddiagramsToolStripMenuItem.Name = "FielddiagramsToolStripMenuItem";
            this.FielddiagramsToolStripMenuItem.Size = new System.Drawing.Size(228, 22);
            this.FielddiagramsToolStripMenuItem.Text = "*field_diagrams";
            // 
            // FieldtypeChartToolStripMenuItem1
            // 
            this.FieldtypeChartToolStripMenuItem1.Image = ((System.Drawing.Image)(resources.GetObject("FieldtypeChartToolStripMenuItem1.Image")));
            this.FieldtypeChartToolStripMenuItem1.Name = "FieldtypeChartToolStripMenuItem1";
            this.FieldtypeChartToolStripMenuItem1.Size = new System.Drawing.Size(219, 22);
            this.FieldtypeChartToolStripMenuItem1.Text = "*field_type_Chart";
            // 
            // FieldtypeliniendiagrammToolStripMenuItem
            // 
            this.FieldtypeliniendiagrammToolStripMenuItem.Image = global::ValvoTra.My.Resources.Resources._16_16_Liniendiagramm;
            this.FieldtypeliniendiagrammToolStripMenuItem.Name = "FieldtypeliniendiagrammToolStripMenuItem";
            this.FieldtypeliniendiagrammToolStripMenuItem.Size = new System.Drawing.Size(219, 22);
            this.FieldtypeliniendiagrammToolStripMenuItem.Text = "*field_type_liniendiagramm";
            // 
            // FieldtypelinienanimationToolStripMenuItem
            // 
            this.FieldtypelinienanimationToolStripMenuItem.Image = global::ValvoTra.My.Resources.Resources._16_16_Linienanimation;
            this.FieldtypelinienanimationToolStripMenuItem.Name = "FieldtypelinienanimationToolStripMenuItem";
            this.FieldtypelinienanimationToolStripMenuItem.Size = new System.Drawing.Size(228, 22);
            this.FieldtypelinienanimationToolStripMenuItem.Text = "*field_type_linienanimation";
            // 
            // FieldtypeproformatToolStripMenuItem
            // 
            this.FieldtypeproformatToolStripMenuItem.Image = global::ValvoTra.My.Resources.Resources._16_16_Pro_Format;
            this.FieldtypeproformatToolStripMenuItem.Name = "FieldtypeproformatToolStripMenuItem";
            this.FieldtypeproformatToolStripMenuItem.Size = new System.Drawing.Size(228, 22);
            this.FieldtypeproformatToolStripMenuItem.Text = "*field_type_proformat";
            // 
            // FieldtypebildformatToolStripMenuItem
            // 
            this.FieldtypebildformatToolStripMenuItem.Image = global::ValvoTra.My.Resources.Resources._16_16_Bildformat;
            this.FieldtypebildformatToolStripMenuItem.Name = "FieldtypebildformatToolStripMenuItem";
            this.FieldtypebildformatToolStripMenuItem.Size = new System.Drawing.Size(228, 22);
            this.FieldtypebildformatToolStripMenuItem.Text = "*field_type_bildformat";
            // 
            // FieldtypetastentransferToolStripMenuItem
            // 
            this.FieldtypetastentransferToolStripMenuItem.Image = global::ValvoTra.My.Resources.Resources._16_16_Tasten_Transfer;
            this.FieldtypetastentransferToolStripMenuItem.Name = "FieldtypetastentransferToolStripMenuItem";
            this.FieldtypetastentransferToolStripMenuItem.Size = new System.Drawing.Size(228, 22);
            this.FieldtypetastentransferToolStripMenuItem.Text = "*field_type_tastentransfer";
            // 
            // FieldtypeprotokollblockToolStripMenuItem
            // 
            this.FieldtypeprotokollblockToolStripMenuItem.Image = global::ValvoTra.My.Resources.Resources._16_16_Protokollblock;
            this.FieldtypeprotokollblockToolStripMenuItem.Name = "FieldtypeprotokollblockToolStripMenuItem";
            this.FieldtypeprotokollblockToolStripMenuItem.Size = new System.Drawing.Size(228, 22);
            this.FieldtypeprotokollblockToolStripMenuItem.Text = "*field_type_protokollblock";
            // 
            // FieldtypemediaToolStripMenuItem
            // 
            this.FieldtypemediaToolStripMenuItem.Image = global::ValvoTra.My.Resources.Resources._16_16_Media_Feld;
            this.FieldtypemediaToolStripMenuItem.Name = "FieldtypemediaToolStripMenuItem";
            this.FieldtypemediaToolStripMenuItem.Size = new System.Drawing.Size(228, 22);
            this.FieldtypemediaToolStripMenuItem.Text = "*field_type_media";
            // 
            // FieldtypelinienschreiberToolStripMenuItem
            // 
            this.FieldtypelinienschreiberToolStripMenuItem.Image = global::ValvoTra.My.Resources.Resources._16_16_Linienschreiber;
            this.FieldtypelinienschreiberToolStripMenuItem.Name = "FieldtypelinienschreiberToolStripMenuItem";
            this.FieldtypelinienschreiberToolStripMenuItem.Size = new System.Drawing.Size(228, 22);
            this.FieldtypelinienschreiberToolStripMenuItem.Text = "*field_type_linienschreiber";
            // 
            // FieldtypeskalaToolStripMenuItem
            // 
            this.FieldtypeskalaToolStripMenuItem.Image = global::ValvoTra.My.Resources.Resources._16_16_Skala;
            this.FieldtypeskalaToolStripMenuItem.Name = "FieldtypeskalaToolStripMenuItem";
            this.FieldtypeskalaToolStripMenuItem.Size = new System.Drawing.Size(228, 22);
            this.FieldtypeskalaToolStripMenuItem.Text = "*field_type_skala";
            // 
            // FieldtypeDBProviderToolStripMenuItem
            // 
            this.FieldtypeDBProviderToolStripMenuItem.Image = global::ValvoTra.My.Resources.Resources._16_16_DBProvider;
            this.FieldtypeDBProviderToolStripMenuItem.Name = "FieldtypeDBProviderToolStripMenuItem";
            this.FieldtypeDBProviderToolStripMenuItem.Size = new System.Drawing.Size(228, 22);
            this.FieldtypeDBProviderToolStripMenuItem.Text = "*field_type_dbdataprovider";
            // 
            // FieldtypesystemfeldToolStripMenuItem
            // 
            this.FieldtypesystemfeldToolStripMenuItem.Image = global::ValvoTra.My.Resources.Resources._16_16_Systemfeld;
            this.FieldtypesystemfeldToolStripMenuItem.Name = "FieldtypesystemfeldToolStripMenuItem";
            this.FieldtypesystemfeldToolStripMenuItem.Size = new System.Drawing.Size(228, 22);
            this.FieldtypesystemfeldToolStripMenuItem.Text = "*field_type_systemfeld";
            // 
            // FieldCopytoClipToolStripMenuItem
            // 
            this.FieldCopytoClipToolStripMenuItem.Image = ((System.Drawing.Image)(resources.GetObject("FieldCopytoClipToolStripMenuItem.Image")));
            this.FieldCopytoClipToolStripMenuItem.Name = "FieldCopytoClipToolStripMenuItem";
            this.FieldCopytoClipToolStripMenuItem.Size = new System.Drawing.Size(230, 22);
            this.FieldCopytoClipToolStripMenuItem.Text = "*Field_Copy_to_Clipboard";
            // 
            // FieldCutToolStripMenuItem
            // 
            this.FieldCutToolStripMenuItem.Image = ((System.Drawing.Image)(resources.GetObject("FieldCutToolStripMenuItem.Image")));
            this.FieldCutToolStripMenuItem.Name = "FieldCutToolStripMenuItem";
            this.FieldCutToolStripMenuItem.Size = new System.Drawing.Size(230, 22);
            this.FieldCutToolStripMenuItem.Text = "*Field_cutField";
            // 
            // FieldPastefromClipboardToolStripMenuItem
            // 
            this.FieldPastefromClipboardToolStripMenuItem.Image = ((System.Drawing.Image)(resources.GetObject("FieldPastefromClipboardToolStripMenuItem.Image")));
            this.FieldPastefromClipboardToolStripMenuItem.Name = "FieldPastefromClipboardToolStripMenuItem";
            this.FieldPastefromClipboardToolStripMenuItem.Size = new System.Drawing.Size(230, 22);
            this.FieldPastefromClipboardToolStripMenuItem.Text = "*Field_Paste_from_Clipboard";
            // 
            // FieldCopyDirectToolStripMenuItem
            // 
            this.FieldCopyDirectToolStripMenuItem.Name = "FieldCopyDirectToolStripMenuItem";
            this.FieldCopyDirectToolStripMenuItem.Size = new System.Drawing.Size(230, 22);
            this.FieldCopyDirectToolStripMenuItem.Text = "*Field_CopyDirect";
            // 
            // FrmFieldMoveDuplicateToolStripMenuItem
            // 
            this.FrmFieldMoveDuplicateToolStripMenuItem.Name = "FrmFieldMoveDuplicateToolStripMenuItem";
            this.FrmFieldMoveDuplicateToolStripMenuItem.Size = new System.Drawing.Size(230, 22);
            this.FrmFieldMoveDuplicateToolStripMenuItem.Text = "*frmFieldMoveDuplicateMain";
            // 
            // FieldDeleteToolStripMenuItem
            // 
            this.FieldDeleteToolStripMenuItem.Image = ((System.Drawing.Image)(resources.GetObject("FieldDeleteToolStripMenuItem.Image")));
            this.FieldDeleteToolStripMenuItem.Name = "FieldDeleteToolStripMenuItem";
            this.FieldDeleteToolStripMenuItem.Size = new System.Drawing.Size(230, 22);
            this.FieldDeleteToolStripMenuItem.Text = "*Field_Delete";
            // 
            // ToolStripSeparator46
            // 
            this.ToolStripSeparator46.Name = "ToolStripSeparator46";
            this.ToolStripSeparator46.Size = new System.Drawing.Size(227, 6);
            // 
            // FieldUndoToolStripMenuItem
            // 
            this.FieldUndoToolStripMenuItem.Enabled = false;
            this.FieldUndoToolStripMenuItem.Name = "FieldUndoToolStripMenuItem";
            this.FieldUndoToolStripMenuItem.ShortcutKeys = ((System.Windows.Forms.Keys)((System.Windows.Forms.Keys.Control | System.Windows.Forms.Keys.Z)));
            this.FieldUndoToolStripMenuItem.Size = new System.Drawing.Size(230, 22);
            this.FieldUndoToolStripMenuItem.Text = "*Field_Undo";
            // 
            // FieldRedoToolStripMenuItem
            // 
            this.FieldRedoToolStripMenuItem.Enabled = false;
            this.FieldRedoToolStripMenuItem.Name = "FieldRedoToolStripMenuItem";
            this.FieldRedoToolStripMenuItem.ShortcutKeys = ((System.Windows.Forms.Keys)((System.Windows.Forms.Keys.Control | System.Windows.Forms.Keys.Y)));
            this.FieldRedoToolStripMenuItem.Size = new System.Drawing.Size(230, 22);
            this.FieldRedoToolStripMenuItem.Text = "*Field_Redo";
            // 
            // ToolStripSeparator24
            // 
            this.ToolStripSeparator24.Name = "ToolStripSeparator24";
            this.ToolStripSeparator24.Size = new System.Drawing.Size(227, 6);
            // 
            // field_SelectAll
            // 
            this.field_SelectAll.Name = "field_SelectAll";
            this.field_SelectAll.Size = new System.Drawing.Size(230, 22);
            this.field_SelectAll.Text = "*field_SelectAll";
            // 
            // field_InvertSelection
            // 
            this.field_InvertSelection.Name = "field_InvertSelection";
            this.field_InvertSelection.Size = new System.Drawing.Size(230, 22);
            this.field_InvertSelection.Text = "*field_InvertSelection";
            // 
            // ToolStripSeparator50
            // 
            this.ToolStripSeparator50.Name = "ToolStripSeparator50";
            this.ToolStripSeparator50.Size = new System.Drawing.Size(227, 6);
            // 
            // FieldBurnInToolStripMenuItem
            // 
            this.FieldBurnInToolStripMenuItem.DropDownItems.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.FieldBurnInFullToolStripMenuItem,
            this.FieldBurnInBorderToolStripMenuItem});
            this.FieldBurnInToolStripMenuItem.Name = "FieldBurnInToolStripMenuItem";
            this.FieldBurnInToolStripMenuItem.Size = new System.Drawing.Size(230, 22);
            this.FieldBurnInToolStripMenuItem.Text = "*Field_BurnIn";
            // 
            // FieldBurnInFullToolStripMenuItem
            // 
            this.FieldBurnInFullToolStripMenuItem.Image = ((System.Drawing.Image)(resources.GetObject("FieldBurnInFullToolStripMenuItem.Image")));
            this.FieldBurnInFullToolStripMenuItem.Name = "FieldBurnInFullToolStripMenuItem";
            this.FieldBurnInFullToolStripMenuItem.Size = new System.Drawing.Size(177, 22);
            this.FieldBurnInFullToolStripMenuItem.Text = "*field_burninFull";
            // 
            // FieldBurnInBorderToolStripMenuItem
            // 
            this.FieldBurnInBorderToolStripMenuItem.Image = ((System.Drawing.Image)(resources.GetObject("FieldBurnInBorderToolStripMenuItem.Image")));
            this.FieldBurnInBorderToolStripMenuItem.Name = "FieldBurnInBorderToolStripMenuItem";
            this.FieldBurnInBorderToolStripMenuItem.Size = new System.Drawing.Size(177, 22);
            this.FieldBurnInBorderToolStripMenuItem.Text = "*field_burninBorder";
            // 
            // FieldSearchToolStripMenuItem
            // 
            this.FieldSearchToolStripMenuItem.Image = ((System.Drawing.Image)(resources.GetObject("FieldSearchToolStripMenuItem.Image")));
            this.FieldSearchToolStripMenuItem.Name = "FieldSearchToolStripMenuItem";
            this.FieldSearchToolStripMenuItem.ShortcutKeys = ((System.Windows.Forms.Keys)((System.Windows.Forms.Keys.Control | System.Windows.Forms.Keys.F)));
            this.FieldSearchToolStripMenuItem.Size = new System.Drawing.Size(230, 22);
            this.FieldSearchToolStripMenuItem.Text = "*Field_Search";
            // 
            // FieldCountToolStripMenuItem
            // 
            this.FieldCountToolStripMenuItem.Image = ((System.Drawing.Image)(resources.GetObject("FieldCountToolStripMenuItem.Image")));
            this.FieldCountToolStripMenuItem.Name = "FieldCountToolStripMenuItem";
            this.FieldCountToolStripMenuItem.Size = new System.Drawing.Size(230, 22);
            this.FieldCountToolStripMenuItem.Text = "*Field_Count";
            // 
            // FieldNumberingToolStripMenuItem
            // 
            this.FieldNumberingToolStripMenuItem.DropDownItems.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.FieldNumberingHorizontalToolStripMenuItem,
            this.FieldNumberingVertikalToolStripMenuItem});
            this.FieldNumberingToolStripMenuItem.Image = ((System.Drawing.Image)(resources.GetObject("FieldNumberingToolStripMenuItem.Image")));
            this.FieldNumberingToolStripMenuItem.Name = "FieldNumberingToolStripMenuItem";
            this.FieldNumberingToolStripMenuItem.Size = new System.Drawing.Size(230, 22);
            this.FieldNumberingToolStripMenuItem.Text = "*Field_Numbering";
            // 
            // FieldNumberingHorizontalToolStripMenuItem
            // 
            this.FieldNumberingHorizontalToolStripMenuItem.Name = "FieldNumberingHorizontalToolStripMenuItem";
            this.FieldNumberingHorizontalToolStripMenuItem.Size = new System.Drawing.Size(230, 22);
            this.FieldNumberingHorizontalToolStripMenuItem.Text = "*Field_Numbering_Horizontal";
            // 
            // FieldNumberingVertikalToolStripMenuItem
            // 
            this.FieldNumberingVertikalToolStripMenuItem.Name = "FieldNumberingVertikalToolStripMenuItem";
            this.FieldNumberingVertikalToolStripMenuItem.Size = new System.Drawing.Size(230, 22);
            this.FieldNumberingVertikalToolStripMenuItem.Text = "*Field_Numbering_Vertikal";
            // 
            // FieldPropertiesToolStripMenuItem
            // 
            this.FieldPropertiesToolStripMenuItem.Name = "FieldPropertiesToolStripMenuItem";
            this.FieldPropertiesToolStripMenuItem.Size = new System.Drawing.Size(230, 22);
            this.FieldPropertiesToolStripMenuItem.Text = "*Field_Properties";
            // 
            // FieldStylesToolStripMenuItem
            // 
            this.FieldStylesToolStripMenuItem.Name = "FieldStylesToolStripMenuItem";
            this.FieldStylesToolStripMenuItem.Size = new System.Drawing.Size(230, 22);
            this.FieldStylesToolStripMenuItem.Text = "*frmStyles_grpStyles";
            // 
            // ToolStripSeparator26
            // 
            this.ToolStripSeparator26.Name = "ToolStripSeparator26";
            this.ToolStripSeparator26.Size = new System.Drawing.Size(227, 6);
            // 
            // FieldSaveasContainerToolStripMenuItem
            // 
            this.FieldSaveasContainerToolStripMenuItem.Name = "FieldSaveasContainerToolStripMenuItem";
            this.FieldSaveasContainerToolStripMenuItem.Size = new System.Drawing.Size(230, 22);
            this.FieldSaveasContainerToolStripMenuItem.Text = "*Field_Save_as_Container";
            // 
            // ToolStripSeparator25
            // 
            this.ToolStripSeparator25.Name = "ToolStripSeparator25";
            this.ToolStripSeparator25.Size = new System.Drawing.Size(227, 6);
            // 
            // FieldMacroSaveToolStripMenuItem
            // 
            this.FieldMacroSaveToolStripMenuItem.Name = "FieldMacroSaveToolStripMenuItem";
            this.FieldMacroSaveToolStripMenuItem.Size = new System.Drawing.Size(230, 22);
            this.FieldMacroSaveToolStripMenuItem.Text = "*Field_Macro_Save";
            // 
            // FieldMacroLoadToolStripMenuItem
            // 
            this.FieldMacroLoadToolStripMenuItem.Name = "FieldMacroLoadToolStripMenuItem";
            this.FieldMacroLoadToolStripMenuItem.Size = new System.Drawing.Size(230, 22);
            this.FieldMacroLoadToolStripMenuItem.Text = "*Field_Macro_Load";
            // 
            // FieldMacroDeleteToolStripMenuItem
            // 
            this.FieldMacroDeleteToolStripMenuItem.Name = "FieldMacroDeleteToolStripMenuItem";
            this.FieldMacroDeleteToolStripMenuItem.Size = new System.Drawing.Size(230, 22);
            this.FieldMacroDeleteToolStripMenuItem.Text = "*Field_Macro_Delete";
            // 
            // ToolStripSeparator27
            // 
            this.ToolStripSeparator27.Name = "ToolStripSeparator27";
            this.ToolStripSeparator27.Size = new System.Drawing.Size(227, 6);
            // 
            // SymbolManager_Aufruf_ToolStripMenuItem
            // 
            this.SymbolManager_Aufruf_ToolStripMenuItem.Image = global::ValvoTra.My.Resources.Resources._16x16_0026_Symbolbibliothek_2;
            this.SymbolManager_Aufruf_ToolStripMenuItem.Name = "SymbolManager_Aufruf_ToolStripMenuItem";
            this.SymbolManager_Aufruf_ToolStripMenuItem.Size = new System.Drawing.Size(230, 22);
            this.SymbolManager_Aufruf_ToolStripMenuItem.Text = "*frmSymbolManager";
            // 
            // TextGenerellToolStripMenuItem
            // 
            this.TextGenerellToolStripMenuItem.DropDownItems.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.TextFieldToolStripMenuItem,
            this.TextInfoToolStripMenuItem,
            this.TextAlarmToolStripMenuItem,
            this.ToolStripSeparator39,
            this.TextReportToolStripMenuItem,
            this.TextLWHeadersToolStripMenuItem,
            this.TextAuthToolStripMenuItem,
            this.TextOnlineToolStripMenuItem,
            this.ToolStripSeparator49,
            this.FrmFeldtexteVerschiebenToolStripMenuItem,
            this.FrmFeldtexteVerschiebenToolStripMenuItem1});
            this.TextGenerellToolStripMenuItem.Enabled = false;
            this.TextGenerellToolStripMenuItem.Name = "TextGenerellToolStripMenuItem";
            this.TextGenerellToolStripMenuItem.Size = new System.Drawing.Size(93, 20);
            this.TextGenerellToolStripMenuItem.Text = "*Text_Generell";
            // 
            // TextFieldToolStripMenuItem
            // 
            this.TextFieldToolStripMenuItem.Name = "TextFieldToolStripMenuItem";
            this.TextFieldToolStripMenuItem.Size = new System.Drawing.Size(214, 22);
            this.TextFieldToolStripMenuItem.Text = "*Text_Field";
            // 
            // TextInfoToolStripMenuItem
            // 
            this.TextInfoToolStripMenuItem.Name = "TextInfoToolStripMenuItem";
            this.TextInfoToolStripMenuItem.Size = new System.Drawing.Size(214, 22);
            this.TextInfoToolStripMenuItem.Text = "*Text_Info";
            // 
            // TextAlarmToolStripMenuItem
            // 
            this.TextAlarmToolStripMenuItem.Name = "TextAlarmToolStripMenuItem";
            this.TextAlarmToolStripMenuItem.Size = new System.Drawing.Size(214, 22);
            this.TextAlarmToolStripMenuItem.Text = "*Text_Alarm";
            // 
            // ToolStripSeparator39
            // 
            this.ToolStripSeparator39.Name = "ToolStripSeparator39";
            this.ToolStripSeparator39.Size = new System.Drawing.Size(211, 6);
            // 
            // TextReportToolStripMenuItem
            // 
            this.TextReportToolStripMenuItem.Name = "TextReportToolStripMenuItem";
            this.TextReportToolStripMenuItem.Size = new System.Drawing.Size(214, 22);
            this.TextReportToolStripMenuItem.Text = "*Text_Report";
            // 
            // TextLWHeadersToolStripMenuItem
            // 
            this.TextLWHeadersToolStripMenuItem.Name = "TextLWHeadersToolStripMenuItem";
            this.TextLWHeadersToolStripMenuItem.Size = new System.Drawing.Size(214, 22);
            this.TextLWHeadersToolStripMenuItem.Text = "*Text_LWHeaders";
            // 
            // TextAuthToolStripMenuItem
            // 
            this.TextAuthToolStripMenuItem.Name = "TextAuthToolStripMenuItem";
            this.TextAuthToolStripMenuItem.Size = new System.Drawing.Size(214, 22);
            this.TextAuthToolStripMenuItem.Text = "*Text_Auth";
            // 
            // TextOnlineToolStripMenuItem
            // 
            this.TextOnlineToolStripMenuItem.Name = "TextOnlineToolStripMenuItem";
            this.TextOnlineToolStripMenuItem.Size = new System.Drawing.Size(214, 22);
            this.TextOnlineToolStripMenuItem.Text = "*Text_Online";
            this.TextOnlineToolStripMenuItem.Visible = false;
            // 
            // ToolStripSeparator49
            // 
            this.ToolStripSeparator49.Name = "ToolStripSeparator49";
            this.ToolStripSeparator49.Size = new System.Drawing.Size(211, 6);
            this.ToolStripSeparator49.Visible = false;
            // 
            // FrmFeldtexteVerschiebenToolStripMenuItem
            // 
            this.FrmFeldtexteVerschiebenToolStripMenuItem.Name = "FrmFeldtexteVerschiebenToolStripMenuItem";
            this.FrmFeldtexteVerschiebenToolStripMenuItem.Size = new System.Drawing.Size(214, 22);
            this.FrmFeldtexteVerschiebenToolStripMenuItem.Text = "*frmFeldtexte_Verschieben";
            this.FrmFeldtexteVerschiebenToolStripMenuItem.Visible = false;
            // 
            // FrmFeldtexteVerschiebenToolStripMenuItem1
            // 
            this.FrmFeldtexteVerschiebenToolStripMenuItem1.Name = "FrmFeldtexteVerschiebenToolStripMenuItem1";
            this.FrmFeldtexteVerschiebenToolStripMenuItem1.Size = new System.Drawing.Size(214, 22);
            this.FrmFeldtexteVerschiebenToolStripMenuItem1.Text = "*frmInfotexte_Verschieben";
            this.FrmFeldtexteVerschiebenToolStripMenuItem1.Visible = false;
            // 
            // CommunicationGenerellToolStripMenuItem
            // 
            this.CommunicationGenerellToolStripMenuItem.DropDownItems.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.CommunicationChannelToolStripMenuItem,
            this.CommunicationDBConnections,
            this.Communication_VarWizardToolStrip,
            this.CommunicationVDFToolStripMenuItem,
            this.CommunicationPVQueryToolStripMenuItem,
            this.CommunicationChannelQueryToolStripMenuItem,
            this.FrmWhitelistToolStripMenuItem,
            this.ToolStripSeparator28,
            this.CommunicationPVMoveToolStripMenuItem});
            this.CommunicationGenerellToolStripMenuItem.Enabled = false;
            this.CommunicationGenerellToolStripMenuItem.Name = "CommunicationGenerellToolStripMenuItem";
            this.CommunicationGenerellToolStripMenuItem.Size = new System.Drawing.Size(159, 20);
            this.CommunicationGenerellToolStripMenuItem.Text = "*Communication_Generell";
            // 
            // CommunicationChannelToolStripMenuItem
            // 
            this.CommunicationChannelToolStripMenuItem.Image = ((System.Drawing.Image)(resources.GetObject("CommunicationChannelToolStripMenuItem.Image")));
            this.CommunicationChannelToolStripMenuItem.Name = "CommunicationChannelToolStripMenuItem";
            this.CommunicationChannelToolStripMenuItem.ShortcutKeys = ((System.Windows.Forms.Keys)((System.Windows.Forms.Keys.Control | System.Windows.Forms.Keys.O)));
            this.CommunicationChannelToolStripMenuItem.Size = new System.Drawing.Size(260, 22);
            this.CommunicationChannelToolStripMenuItem.Text = "*Communication_Channel";
            // 
            // CommunicationDBConnections
            // 
            this.CommunicationDBConnections.Image = global::ValvoTra.My.Resources.Resources.database;
            this.CommunicationDBConnections.Name = "CommunicationDBConnections";
            this.CommunicationDBConnections.Size = new System.Drawing.Size(260, 22);
            this.CommunicationDBConnections.Text = "*frmDBConnections";
            // 
            // Communication_VarWizardToolStrip
            // 
            this.Communication_VarWizardToolStrip.Image = global::ValvoTra.My.Resources.Resources._16x16_VDF_Wizard;
            this.Communication_VarWizardToolStrip.Name = "Communication_VarWizardToolStrip";
            this.Communication_VarWizardToolStrip.Size = new System.Drawing.Size(260, 22);
            this.Communication_VarWizardToolStrip.Text = "*frmVariablenWizard";
            // 
            // CommunicationVDFToolStripMenuItem
            // 
            this.CommunicationVDFToolStripMenuItem.Image = ((System.Drawing.Image)(resources.GetObject("CommunicationVDFToolStripMenuItem.Image")));
            this.CommunicationVDFToolStripMenuItem.Name = "CommunicationVDFToolStripMenuItem";
            this.CommunicationVDFToolStripMenuItem.ShortcutKeys = ((System.Windows.Forms.Keys)((System.Windows.Forms.Keys.Alt | System.Windows.Forms.Keys.F)));
            this.CommunicationVDFToolStripMenuItem.Size = new System.Drawing.Size(260, 22);
            this.CommunicationVDFToolStripMenuItem.Text = "*Communication_VDF";
            // 
            // CommunicationPVQueryToolStripMenuItem
            // 
            this.CommunicationPVQueryToolStripMenuItem.Image = ((System.Drawing.Image)(resources.GetObject("CommunicationPVQueryToolStripMenuItem.Image")));
            this.CommunicationPVQueryToolStripMenuItem.Name = "CommunicationPVQueryToolStripMenuItem";
            this.CommunicationPVQueryToolStripMenuItem.Size = new System.Drawing.Size(260, 22);
            this.CommunicationPVQueryToolStripMenuItem.Text = "*Communication_PV_Query";
            // 
            // CommunicationChannelQueryToolStripMenuItem
            // 
            this.CommunicationChannelQueryToolStripMenuItem.Image = ((System.Drawing.Image)(resources.GetObject("CommunicationChannelQueryToolStripMenuItem.Image")));
            this.CommunicationChannelQueryToolStripMenuItem.Name = "CommunicationChannelQueryToolStripMenuItem";
            this.CommunicationChannelQueryToolStripMenuItem.Size = new System.Drawing.Size(260, 22);
            this.CommunicationChannelQueryToolStripMenuItem.Text = "*Communication_Channel_Query";
            // 
            // FrmWhitelistToolStripMenuItem
            // 
            this.FrmWhitelistToolStripMenuItem.Enabled = false;
            this.FrmWhitelistToolStripMenuItem.Image = ((System.Drawing.Image)(resources.GetObject("FrmWhitelistToolStripMenuItem.Image")));
            this.FrmWhitelistToolStripMenuItem.Name = "FrmWhitelistToolStripMenuItem";
            this.FrmWhitelistToolStripMenuItem.Size = new System.Drawing.Size(260, 22);
            this.FrmWhitelistToolStripMenuItem.Text = "*frmWhitelist1";
            // 
            // ToolStripSeparator28
            // 
            this.ToolStripSeparator28.Name = "ToolStripSeparator28";
            this.ToolStripSeparator28.Size = new System.Drawing.Size(257, 6);
            // 
            // CommunicationPVMoveToolStripMenuItem
            // 
            this.CommunicationPVMoveToolStripMenuItem.Image = ((System.Drawing.Image)(resources.GetObject("CommunicationPVMoveToolStripMenuItem.Image")));
            this.CommunicationPVMoveToolStripMenuItem.Name = "CommunicationPVMoveToolStripMenuItem";
            this.CommunicationPVMoveToolStripMenuItem.Size = new System.Drawing.Size(260, 22);
            this.CommunicationPVMoveToolStripMenuItem.Text = "*Communication_PV_Move";
            // 
            // OptionGenerellToolStripMenuItem
            // 
            this.OptionGenerellToolStripMenuItem.DropDownItems.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.OptionReceptToolStripMenuItem,
            this.OptionProtocollToolStripMenuItem,
            this.OptionMeldesystemToolStripMenuItem,
            this.OptionHTMLToolStripMenuItem,
            this.OptionScriptEditorToolStripMenuItem,
            this.FBToolStripMenuItem,
            this.ToolStripSeparator30,
            this.OptionPrintFontsToolStripMenuItem,
            this.OptionFontReplacementToolStripMenuItem,
            this.ToolStripSeparator31,
            this.OptionEditorSettingsToolStripMenuItem});
            this.OptionGenerellToolStripMenuItem.Name = "OptionGenerellToolStripMenuItem";
            this.OptionGenerellToolStripMenuItem.Size = new System.Drawing.Size(109, 20);
            this.OptionGenerellToolStripMenuItem.Text = "*Option_Generell";
            // 
            // OptionReceptToolStripMenuItem
            // 
            this.OptionReceptToolStripMenuItem.Enabled = false;
            this.OptionReceptToolStripMenuItem.Image = ((System.Drawing.Image)(resources.GetObject("OptionReceptToolStripMenuItem.Image")));
            this.OptionReceptToolStripMenuItem.Name = "OptionReceptToolStripMenuItem";
            this.OptionReceptToolStripMenuItem.Size = new System.Drawing.Size(214, 22);
            this.OptionReceptToolStripMenuItem.Text = "*Option_Recept";
            // 
            // OptionProtocollToolStripMenuItem
            // 
            this.OptionProtocollToolStripMenuItem.Enabled = false;
            this.OptionProtocollToolStripMenuItem.Image = ((System.Drawing.Image)(resources.GetObject("OptionProtocollToolStripMenuItem.Image")));
            this.OptionProtocollToolStripMenuItem.Name = "OptionProtocollToolStripMenuItem";
            this.OptionProtocollToolStripMenuItem.Size = new System.Drawing.Size(214, 22);
            this.OptionProtocollToolStripMenuItem.Text = "*Option_Protocoll";
            // 
            // OptionMeldesystemToolStripMenuItem
            // 
            this.OptionMeldesystemToolStripMenuItem.Enabled = false;
            this.OptionMeldesystemToolStripMenuItem.Image = ((System.Drawing.Image)(resources.GetObject("OptionMeldesystemToolStripMenuItem.Image")));
            this.OptionMeldesystemToolStripMenuItem.Name = "OptionMeldesystemToolStripMenuItem";
            this.OptionMeldesystemToolStripMenuItem.Size = new System.Drawing.Size(214, 22);
            this.OptionMeldesystemToolStripMenuItem.Text = "*Option_Meldesystem";
            // 
            // OptionHTMLToolStripMenuItem
            // 
            this.OptionHTMLToolStripMenuItem.Enabled = false;
            this.OptionHTMLToolStripMenuItem.Image = ((System.Drawing.Image)(resources.GetObject("OptionHTMLToolStripMenuItem.Image")));
            this.OptionHTMLToolStripMenuItem.Name = "OptionHTMLToolStripMenuItem";
            this.OptionHTMLToolStripMenuItem.Size = new System.Drawing.Size(214, 22);
            this.OptionHTMLToolStripMenuItem.Text = "*Option_HTML";
            // 
            // OptionScriptEditorToolStripMenuItem
            // 
            this.OptionScriptEditorToolStripMenuItem.Enabled = false;
            this.OptionScriptEditorToolStripMenuItem.Image = ((System.Drawing.Image)(resources.GetObject("OptionScriptEditorToolStripMenuItem.Image")));
            this.OptionScriptEditorToolStripMenuItem.Name = "OptionScriptEditorToolStripMenuItem";
            this.OptionScriptEditorToolStripMenuItem.Size = new System.Drawing.Size(214, 22);
            this.OptionScriptEditorToolStripMenuItem.Text = "*Option_ScriptEditor";
            // 
            // FBToolStripMenuItem
            // 
            this.FBToolStripMenuItem.Enabled = false;
            this.FBToolStripMenuItem.Image = ((System.Drawing.Image)(resources.GetObject("FBToolStripMenuItem.Image")));
            this.FBToolStripMenuItem.Name = "FBToolStripMenuItem";
            this.FBToolStripMenuItem.Size = new System.Drawing.Size(214, 22);
            this.FBToolStripMenuItem.Text = "*FB_Manager";
            // 
            // ToolStripSeparator30
            // 
            this.ToolStripSeparator30.Name = "ToolStripSeparator30";
            this.ToolStripSeparator30.Size = new System.Drawing.Size(211, 6);
            // 
            // OptionPrintFontsToolStripMenuItem
            // 
            this.OptionPrintFontsToolStripMenuItem.Enabled = false;
            this.OptionPrintFontsToolStripMenuItem.Image = ((System.Drawing.Image)(resources.GetObject("OptionPrintFontsToolStripMenuItem.Image")));
            this.OptionPrintFontsToolStripMenuItem.Name = "OptionPrintFontsToolStripMenuItem";
            this.OptionPrintFontsToolStripMenuItem.Size = new System.Drawing.Size(214, 22);
            this.OptionPrintFontsToolStripMenuItem.Text = "*Option_PrintFonts";
            // 
            // OptionFontReplacementToolStripMenuItem
            // 
            this.OptionFontReplacementToolStripMenuItem.Name = "OptionFontReplacementToolStripMenuItem";
            this.OptionFontReplacementToolStripMenuItem.Size = new System.Drawing.Size(214, 22);
            this.OptionFontReplacementToolStripMenuItem.Text = "*Option_FontReplacement";
            // 
            // ToolStripSeparator31
            // 
            this.ToolStripSeparator31.Name = "ToolStripSeparator31";
            this.ToolStripSeparator31.Size = new System.Drawing.Size(211, 6);
            // 
            // OptionEditorSettingsToolStripMenuItem
            // 
            this.OptionEditorSettingsToolStripMenuItem.Image = ((System.Drawing.Image)(resources.GetObject("OptionEditorSettingsToolStripMenuItem.Image")));
            this.OptionEditorSettingsToolStripMenuItem.Name = "OptionEditorSettingsToolStripMenuItem";
            this.OptionEditorSettingsToolStripMenuItem.Size = new System.Drawing.Size(214, 22);
            this.OptionEditorSettingsToolStripMenuItem.Text = "*Option_EditorSettings";
            // 
            // AppearanceGenerellToolStripMenuItem
            // 
            this.AppearanceGenerellToolStripMenuItem.DropDownItems.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.AppearanceZoomToolStripMenuItem,
            this.AppearanceFullScreenToolStripMenuItem,
            this.RefreshFieldsInPictureZORDER_ToolStripMenuItem2,
            this.ToolStripSeparator45,
            this.Appearance_Raster,
            this.Appearance_IntelliVDF,
            this.Appearance_ToolTipsToolStripMenuItem,
            this.ToolStripSeparator33,
            this.AppearanceSymbolBarToolStripMenuItem,
            this.AppearanceFieldBarToolStripMenuItem,
            this.AppearancePictureBarToolStripMenuItem,
            this.AppearanceFieldPropertiesToolStripMenuItem,
            this.AppearanceToolboxToolStripMenuItem,
            this.AppearanceTreeviewToolStripMenuItem,
            this.ToolStripSeparator32,
            this.AppearanceResetToolStripMenuItem});
            this.AppearanceGenerellToolStripMenuItem.Enabled = false;
            this.AppearanceGenerellToolStripMenuItem.Name = "AppearanceGenerellToolStripMenuItem";
            this.AppearanceGenerellToolStripMenuItem.Size = new System.Drawing.Size(135, 20);
            this.AppearanceGenerellToolStripMenuItem.Text = "*Appearance_Generell";
            // 
            // AppearanceZoomToolStripMenuItem
            // 
            this.AppearanceZoomToolStripMenuItem.DropDownItems.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.AppearanceZoom1xToolStripMenuItem,
            this.AppearanceZoom2xToolStripMenuItem,
            this.AppearanceZoom4xToolStripMenuItem,
            this.AppearanceZoom8xToolStripMenuItem});
            this.AppearanceZoomToolStripMenuItem.Image = global::ValvoTra.My.Resources.Resources.Lupe;
            this.AppearanceZoomToolStripMenuItem.Name = "AppearanceZoomToolStripMenuItem";
            this.AppearanceZoomToolStripMenuItem.Size = new System.Drawing.Size(347, 22);
            this.AppearanceZoomToolStripMenuItem.Text = "*Appearance_Zoom";
            // 
            // AppearanceZoom1xToolStripMenuItem
            // 
            this.AppearanceZoom1xToolStripMenuItem.Name = "AppearanceZoom1xToolStripMenuItem";
            this.AppearanceZoom1xToolStripMenuItem.Size = new System.Drawing.Size(239, 22);
            this.AppearanceZoom1xToolStripMenuItem.Text = "*Appearance_Zoom1x";
            // 
            // AppearanceZoom2xToolStripMenuItem
            // 
            this.AppearanceZoom2xToolStripMenuItem.Name = "AppearanceZoom2xToolStripMenuItem";
            this.AppearanceZoom2xToolStripMenuItem.ShortcutKeyDisplayString = "";
            this.AppearanceZoom2xToolStripMenuItem.ShortcutKeys = ((System.Windows.Forms.Keys)((System.Windows.Forms.Keys.Control | System.Windows.Forms.Keys.F2)));
            this.AppearanceZoom2xToolStripMenuItem.Size = new System.Drawing.Size(239, 22);
            this.AppearanceZoom2xToolStripMenuItem.Text = "*Appearance_Zoom2x";
            // 
            // AppearanceZoom4xToolStripMenuItem
            // 
            this.AppearanceZoom4xToolStripMenuItem.Name = "AppearanceZoom4xToolStripMenuItem";
            this.AppearanceZoom4xToolStripMenuItem.ShortcutKeyDisplayString = "";
            this.AppearanceZoom4xToolStripMenuItem.ShortcutKeys = ((System.Windows.Forms.Keys)((System.Windows.Forms.Keys.Control | System.Windows.Forms.Keys.F4)));
            this.AppearanceZoom4xToolStripMenuItem.Size = new System.Drawing.Size(239, 22);
            this.AppearanceZoom4xToolStripMenuItem.Text = "*Appearance_Zoom4x";
            // 
            // AppearanceZoom8xToolStripMenuItem
            // 
            this.AppearanceZoom8xToolStripMenuItem.Enabled = false;
            this.AppearanceZoom8xToolStripMenuItem.Name = "AppearanceZoom8xToolStripMenuItem";
            this.AppearanceZoom8xToolStripMenuItem.ShortcutKeys = ((System.Windows.Forms.Keys)((System.Windows.Forms.Keys.Control | System.Windows.Forms.Keys.F8)));
            this.AppearanceZoom8xToolStripMenuItem.Size = new System.Drawing.Size(239, 22);
            this.AppearanceZoom8xToolStripMenuItem.Text = "*Appearance_Zoom8x";
            this.AppearanceZoom8xToolStripMenuItem.Visible = false;
            // 
            // AppearanceFullScreenToolStripMenuItem
            // 
            this.AppearanceFullScreenToolStripMenuItem.Name = "AppearanceFullScreenToolStripMenuItem";
            this.AppearanceFullScreenToolStripMenuItem.ShortcutKeys = System.Windows.Forms.Keys.F11;
            this.AppearanceFullScreenToolStripMenuItem.Size = new System.Drawing.Size(347, 22);
            this.AppearanceFullScreenToolStripMenuItem.Text = "*Appearance_FullScreen";
            // 
            // RefreshFieldsInPictureZORDER_ToolStripMenuItem2
            // 
            this.RefreshFieldsInPictureZORDER_ToolStripMenuItem2.Name = "RefreshFieldsInPictureZORDER_ToolStripMenuItem2";
            this.RefreshFieldsInPictureZORDER_ToolStripMenuItem2.ShortcutKeys = ((System.Windows.Forms.Keys)((System.Windows.Forms.Keys.Shift | System.Windows.Forms.Keys.F12)));
            this.RefreshFieldsInPictureZORDER_ToolStripMenuItem2.Size = new System.Drawing.Size(347, 22);
            this.RefreshFieldsInPictureZORDER_ToolStripMenuItem2.Text = "*RefreshFieldsInPictureZORDER";
            // 
            // ToolStripSeparator45
            // 
            this.ToolStripSeparator45.Name = "ToolStripSeparator45";
            this.ToolStripSeparator45.Size = new System.Drawing.Size(344, 6);
            // 
            // Appearance_Raster
            // 
            this.Appearance_Raster.DropDownItems.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.AppearanceRasterInactiveToolStripMenuItem,
            this.AppearanceRasterVisibleToolStripMenuItem,
            this.ToolStripSeparator42,
            this.RasterAbstand5ToolStripMenuItem,
            this.RasterAbstand10ToolStripMenuItem,
            this.RasterAbstand15ToolStripMenuItem,
            this.RasterAbstand20ToolStripMenuItem,
            this.RasterAbstand25ToolStripMenuItem});
            this.Appearance_Raster.Image = ((System.Drawing.Image)(resources.GetObject("Appearance_Raster.Image")));
            this.Appearance_Raster.Name = "Appearance_Raster";
            this.Appearance_Raster.Size = new System.Drawing.Size(347, 22);
            this.Appearance_Raster.Text = "*frmEditorSettings_tabRaster";
            // 
            // AppearanceRasterInactiveToolStripMenuItem
            // 
            this.AppearanceRasterInactiveToolStripMenuItem.CheckOnClick = true;
            this.AppearanceRasterInactiveToolStripMenuItem.Name = "AppearanceRasterInactiveToolStripMenuItem";
            this.AppearanceRasterInactiveToolStripMenuItem.Size = new System.Drawing.Size(218, 22);
            this.AppearanceRasterInactiveToolStripMenuItem.Text = "*Appearance_Raster_active";
            // 
            // AppearanceRasterVisibleToolStripMenuItem
            // 
            this.AppearanceRasterVisibleToolStripMenuItem.CheckOnClick = true;
            this.AppearanceRasterVisibleToolStripMenuItem.Name = "AppearanceRasterVisibleToolStripMenuItem";
            this.AppearanceRasterVisibleToolStripMenuItem.Size = new System.Drawing.Size(218, 22);
            this.AppearanceRasterVisibleToolStripMenuItem.Text = "*Appearance_Raster_Visible";
            // 
            // ToolStripSeparator42
            // 
            this.ToolStripSeparator42.Name = "ToolStripSeparator42";
            this.ToolStripSeparator42.Size = new System.Drawing.Size(215, 6);
            // 
            // RasterAbstand5ToolStripMenuItem
            // 
            this.RasterAbstand5ToolStripMenuItem.Name = "RasterAbstand5ToolStripMenuItem";
            this.RasterAbstand5ToolStripMenuItem.Size = new System.Drawing.Size(218, 22);
            this.RasterAbstand5ToolStripMenuItem.Text = "*frmEditorSettings_rdb5";
            // 
            // RasterAbstand10ToolStripMenuItem
            // 
            this.RasterAbstand10ToolStripMenuItem.Name = "RasterAbstand10ToolStripMenuItem";
            this.RasterAbstand10ToolStripMenuItem.Size = new System.Drawing.Size(218, 22);
            this.RasterAbstand10ToolStripMenuItem.Text = "*frmEditorSettings_rdb10";
            // 
            // RasterAbstand15ToolStripMenuItem
            // 
            this.RasterAbstand15ToolStripMenuItem.Name = "RasterAbstand15ToolStripMenuItem";
            this.RasterAbstand15ToolStripMenuItem.Size = new System.Drawing.Size(218, 22);
            this.RasterAbstand15ToolStripMenuItem.Text = "*frmEditorSettings_rdb15";
            // 
            // RasterAbstand20ToolStripMenuItem
            // 
            this.RasterAbstand20ToolStripMenuItem.Name = "RasterAbstand20ToolStripMenuItem";
            this.RasterAbstand20ToolStripMenuItem.Size = new System.Drawing.Size(218, 22);
            this.RasterAbstand20ToolStripMenuItem.Text = "*frmEditorSettings_rdb20";
            // 
            // RasterAbstand25ToolStripMenuItem
            // 
            this.RasterAbstand25ToolStripMenuItem.Name = "RasterAbstand25ToolStripMenuItem";
            this.RasterAbstand25ToolStripMenuItem.Size = new System.Drawing.Size(218, 22);
            this.RasterAbstand25ToolStripMenuItem.Text = "*frmEditorSettings_rdb25";
            // 
            // Appearance_IntelliVDF
            // 
            this.Appearance_IntelliVDF.Name = "Appearance_IntelliVDF";
            this.Appearance_IntelliVDF.Size = new System.Drawing.Size(347, 22);
            this.Appearance_IntelliVDF.Text = "*frmEditorSettings_tabIntelliVDF";
            // 
            // Appearance_ToolTipsToolStripMenuItem
            // 
            this.Appearance_ToolTipsToolStripMenuItem.CheckOnClick = true;
            this.Appearance_ToolTipsToolStripMenuItem.Name = "Appearance_ToolTipsToolStripMenuItem";
            this.Appearance_ToolTipsToolStripMenuItem.Size = new System.Drawing.Size(347, 22);
            this.Appearance_ToolTipsToolStripMenuItem.Text = "*Appearance_ToolTips";
            // 
            // ToolStripSeparator33
            // 
            this.ToolStripSeparator33.Name = "ToolStripSeparator33";
            this.ToolStripSeparator33.Size = new System.Drawing.Size(344, 6);
            // 
            // AppearanceSymbolBarToolStripMenuItem
            // 
            this.AppearanceSymbolBarToolStripMenuItem.Checked = true;
            this.AppearanceSymbolBarToolStripMenuItem.CheckState = System.Windows.Forms.CheckState.Checked;
            this.AppearanceSymbolBarToolStripMenuItem.Name = "AppearanceSymbolBarToolStripMenuItem";
            this.AppearanceSymbolBarToolStripMenuItem.Size = new System.Drawing.Size(347, 22);
            this.AppearanceSymbolBarToolStripMenuItem.Text = "*Appearance_SymbolBar";
            // 
            // AppearanceFieldBarToolStripMenuItem
            // 
            this.AppearanceFieldBarToolStripMenuItem.Checked = true;
            this.AppearanceFieldBarToolStripMenuItem.CheckOnClick = true;
            this.AppearanceFieldBarToolStripMenuItem.CheckState = System.Windows.Forms.CheckState.Checked;
            this.AppearanceFieldBarToolStripMenuItem.Name = "AppearanceFieldBarToolStripMenuItem";
            this.AppearanceFieldBarToolStripMenuItem.Size = new System.Drawing.Size(347, 22);
            this.AppearanceFieldBarToolStripMenuItem.Text = "*Appearance_FieldBar";
            // 
            // AppearancePictureBarToolStripMenuItem
            // 
            this.AppearancePictureBarToolStripMenuItem.Checked = true;
            this.AppearancePictureBarToolStripMenuItem.CheckOnClick = true;
            this.AppearancePictureBarToolStripMenuItem.CheckState = System.Windows.Forms.CheckState.Checked;
            this.AppearancePictureBarToolStripMenuItem.Name = "AppearancePictureBarToolStripMenuItem";
            this.AppearancePictureBarToolStripMenuItem.Size = new System.Drawing.Size(347, 22);
            this.AppearancePictureBarToolStripMenuItem.Text = "*Appearance_PictureBar";
            // 
            // AppearanceFieldPropertiesToolStripMenuItem
            // 
            this.AppearanceFieldPropertiesToolStripMenuItem.Checked = true;
            this.AppearanceFieldPropertiesToolStripMenuItem.CheckOnClick = true;
            this.AppearanceFieldPropertiesToolStripMenuItem.CheckState = System.Windows.Forms.CheckState.Checked;
            this.AppearanceFieldPropertiesToolStripMenuItem.Name = "AppearanceFieldPropertiesToolStripMenuItem";
            this.AppearanceFieldPropertiesToolStripMenuItem.Size = new System.Drawing.Size(347, 22);
            this.AppearanceFieldPropertiesToolStripMenuItem.Text = "*Appearance_FieldProperties";
            // 
            // AppearanceToolboxToolStripMenuItem
            // 
            this.AppearanceToolboxToolStripMenuItem.Checked = true;
            this.AppearanceToolboxToolStripMenuItem.CheckOnClick = true;
            this.AppearanceToolboxToolStripMenuItem.CheckState = System.Windows.Forms.CheckState.Checked;
            this.AppearanceToolboxToolStripMenuItem.Name = "AppearanceToolboxToolStripMenuItem";
            this.AppearanceToolboxToolStripMenuItem.Size = new System.Drawing.Size(347, 22);
            this.AppearanceToolboxToolStripMenuItem.Text = "*Appearance_Toolbox";
            // 
            // AppearanceTreeviewToolStripMenuItem
            // 
            this.AppearanceTreeviewToolStripMenuItem.Checked = true;
            this.AppearanceTreeviewToolStripMenuItem.CheckOnClick = true;
            this.AppearanceTreeviewToolStripMenuItem.CheckState = System.Windows.Forms.CheckState.Checked;
            this.AppearanceTreeviewToolStripMenuItem.Name = "AppearanceTreeviewToolStripMenuItem";
            this.AppearanceTreeviewToolStripMenuItem.Size = new System.Drawing.Size(347, 22);
            this.AppearanceTreeviewToolStripMenuItem.Text = "*Treeview_Apperance";
            // 
            // ToolStripSeparator32
            // 
            this.ToolStripSeparator32.Name = "ToolStripSeparator32";
            this.ToolStripSeparator32.Size = new System.Drawing.Size(344, 6);
            // 
            // AppearanceResetToolStripMenuItem
            // 
            this.AppearanceResetToolStripMenuItem.Name = "AppearanceResetToolStripMenuItem";
            this.AppearanceResetToolStripMenuItem.Size = new System.Drawing.Size(347, 22);
            this.AppearanceResetToolStripMenuItem.Text = "*Appearance_Reset";
            // 
            // HelpGenerellToolStripMenuItem
            // 
            this.HelpGenerellToolStripMenuItem.DropDownItems.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.HelpContentToolStripMenuItem,
            this.ToolStripSeparator34,
            this.HelpWebsiteToolStripMenuItem,
            this.HelpForumToolStripMenuItem,
            this.HelpEmailToolStripMenuItem,
            this.HelpOnlineSupportToolStripMenuItem,
            this.ToolStripSeparator35,
            this.UpdateToolStripMenuItem,
            this.ToolStripSeparator41,
            this.HelpSysInfoToolStripMenuItem,
            this.HelpAboutToolStripMenuItem});
            this.HelpGenerellToolStripMenuItem.Name = "HelpGenerellToolStripMenuItem";
            this.HelpGenerellToolStripMenuItem.Size = new System.Drawing.Size(97, 20);
            this.HelpGenerellToolStripMenuItem.Text = "*Help_Generell";
            // 
            // HelpContentToolStripMenuItem
            // 
            this.HelpContentToolStripMenuItem.Name = "HelpContentToolStripMenuItem";
            this.HelpContentToolStripMenuItem.ShortcutKeys = System.Windows.Forms.Keys.F1;
            this.HelpContentToolStripMenuItem.Size = new System.Drawing.Size(186, 22);
            this.HelpContentToolStripMenuItem.Text = "*Help_Content";
            // 
            // ToolStripSeparator34
            // 
            this.ToolStripSeparator34.Name = "ToolStripSeparator34";
            this.ToolStripSeparator34.Size = new System.Drawing.Size(183, 6);
            // 
            // HelpWebsiteToolStripMenuItem
            // 
            this.HelpWebsiteToolStripMenuItem.Image = global::ValvoTra.My.Resources.Resources._16x16_LANNETEC_Website;
            this.HelpWebsiteToolStripMenuItem.Name = "HelpWebsiteToolStripMenuItem";
            this.HelpWebsiteToolStripMenuItem.Size = new System.Drawing.Size(186, 22);
            this.HelpWebsiteToolStripMenuItem.Text = "*Help_Website";
            // 
            // HelpForumToolStripMenuItem
            // 
            this.HelpForumToolStripMenuItem.Name = "HelpForumToolStripMenuItem";
            this.HelpForumToolStripMenuItem.Size = new System.Drawing.Size(186, 22);
            this.HelpForumToolStripMenuItem.Text = "*Help_Forum";
            // 
            // HelpEmailToolStripMenuItem
            // 
            this.HelpEmailToolStripMenuItem.Image = ((System.Drawing.Image)(resources.GetObject("HelpEmailToolStripMenuItem.Image")));
            this.HelpEmailToolStripMenuItem.Name = "HelpEmailToolStripMenuItem";
            this.HelpEmailToolStripMenuItem.Size = new System.Drawing.Size(186, 22);
            this.HelpEmailToolStripMenuItem.Text = "*Help_EmailQuestion";
            // 
            // HelpOnlineSupportToolStripMenuItem
            // 
            this.HelpOnlineSupportToolStripMenuItem.Name = "HelpOnlineSupportToolStripMenuItem";
            this.HelpOnlineSupportToolStripMenuItem.Size = new System.Drawing.Size(186, 22);
            this.HelpOnlineSupportToolStripMenuItem.Text = "*Help_OnlineSupport";
            // 
            // ToolStripSeparator35
            // 
            this.ToolStripSeparator35.Name = "ToolStripSeparator35";
            this.ToolStripSeparator35.Size = new System.Drawing.Size(183, 6);
            // 
            // UpdateToolStripMenuItem
            // 
            this.UpdateToolStripMenuItem.Image = global::ValvoTra.My.Resources.Resources._16x16_Update;
            this.UpdateToolStripMenuItem.Name = "UpdateToolStripMenuItem";
            this.UpdateToolStripMenuItem.Size = new System.Drawing.Size(186, 22);
            this.UpdateToolStripMenuItem.Text = "*Help_Update";
            // 
            // ToolStripSeparator41
            // 
            this.ToolStripSeparator41.Name = "ToolStripSeparator41";
            this.ToolStripSeparator41.Size = new System.Drawing.Size(183, 6);
            // 
            // HelpSysInfoToolStripMenuItem
            // 
            this.HelpSysInfoToolStripMenuItem.Name = "HelpSysInfoToolStripMenuItem";
            this.HelpSysInfoToolStripMenuItem.Size = new System.Drawing.Size(186, 22);
            this.HelpSysInfoToolStripMenuItem.Text = "*Help_SysInfo";
            // 
            // HelpAboutToolStripMenuItem
            // 
            this.HelpAboutToolStripMenuItem.Name = "HelpAboutToolStripMenuItem";
            this.HelpAboutToolStripMenuItem.Size = new System.Drawing.Size(186, 22);
            this.HelpAboutToolStripMenuItem.Text = "*Help_About";
            // 
            // ToolStrip1
            // 
            this.ToolStrip1.BackColor = System.Drawing.SystemColors.Control;
            this.ToolStrip1.BackgroundImage = global::ValvoTra.My.Resources.Resources.Symbolleiste_Verlauf;
            this.ToolStrip1.Dock = System.Windows.Forms.DockStyle.Bottom;
            this.ToolStrip1.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden;
            this.ToolStrip1.ImageScalingSize = new System.Drawing.Size(32, 32);
            this.ToolStrip1.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.Projekt_Neuanlegen,
            this.Projekt_Öffnen,
            this.Projekt_Speichern,
            this.ToolStripSeparator8,
            this.Projekt_Test,
            this.ToolStripSeparator9,
            this.Bild_Neu,
            this.Bild_Editieren,
            this.Bild_Liste,
            this.SymbolManager_Aufrufen_ToolStripButton,
            this.ToolStripSeparator10,
            this.Feld_Neu,
            this.Feld_Editieren,
            this.Feld_kopieren,
            this.Feld_Cut,
            this.Feld_Paste,
            this.Feld_Löschen,
            this.ToolStripSeparator47,
            this.mnuUndo,
            this.mnuRedo,
            this.ToolStripSeparator11,
            this.Kommunikation_einstellen,
            this.VDF_Bearbeiten,
            this.ToolStripSeparator12,
            this.HTML_Bearbeiten,
            this.Rezeptur_Bearbeiten,
            this.Protokollierung_bearbeiten,
            this.Meldesystem_Bearbeiten,
            this.ToolStripSeparator13,
            this.ScriptEditor_Aufrufen,
            this.FB_Editor_ToolStripButton,
            this.ToolStripSeparator48});
            this.ToolStrip1.Location = new System.Drawing.Point(0, 24);
            this.ToolStrip1.Name = "ToolStrip1";
            this.ToolStrip1.Size = new System.Drawing.Size(1195, 39);
            this.ToolStrip1.TabIndex = 1;
            this.ToolStrip1.Text = "ToolStrip1";
            // 
            // Projekt_Neuanlegen
            // 
            this.Projekt_Neuanlegen.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            this.Projekt_Neuanlegen.Image = ((System.Drawing.Image)(resources.GetObject("Projekt_Neuanlegen.Image")));
            this.Projekt_Neuanlegen.ImageTransparentColor = System.Drawing.Color.Magenta;
            this.Projekt_Neuanlegen.Margin = new System.Windows.Forms.Padding(11, 1, 0, 2);
            this.Projekt_Neuanlegen.Name = "Projekt_Neuanlegen";
            this.Projekt_Neuanlegen.Size = new System.Drawing.Size(36, 36);
            this.Projekt_Neuanlegen.Text = "*tooltips_newProject";
            // 
            // Projekt_Öffnen
            // 
            this.Projekt_Öffnen.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            this.Projekt_Öffnen.Image = ((System.Drawing.Image)(resources.GetObject("Projekt_Öffnen.Image")));
            this.Projekt_Öffnen.ImageTransparentColor = System.Drawing.Color.Magenta;
            this.Projekt_Öffnen.Name = "Projekt_Öffnen";
            this.Projekt_Öffnen.Size = new System.Drawing.Size(36, 36);
            this.Projekt_Öffnen.Text = "*tooltips_openProject";
            // 
            // Projekt_Speichern
            // 
            this.Projekt_Speichern.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            this.Projekt_Speichern.Enabled = false;
            this.Projekt_Speichern.Image = ((System.Drawing.Image)(resources.GetObject("Projekt_Speichern.Image")));
            this.Projekt_Speichern.ImageTransparentColor = System.Drawing.Color.Magenta;
            this.Projekt_Speichern.Name = "Projekt_Speichern";
            this.Projekt_Speichern.Size = new System.Drawing.Size(36, 36);
            this.Projekt_Speichern.Text = "*Project_Save";
            // 
            // ToolStripSeparator8
            // 
            this.ToolStripSeparator8.Name = "ToolStripSeparator8";
            this.ToolStripSeparator8.Size = new System.Drawing.Size(6, 39);
            // 
            // Projekt_Test
            // 
            this.Projekt_Test.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            this.Projekt_Test.Enabled = false;
            this.Projekt_Test.Image = ((System.Drawing.Image)(resources.GetObject("Projekt_Test.Image")));
            this.Projekt_Test.ImageTransparentColor = System.Drawing.Color.Magenta;
            this.Projekt_Test.Name = "Projekt_Test";
            this.Projekt_Test.Size = new System.Drawing.Size(36, 36);
            this.Projekt_Test.Text = "Projekt Testen";
            this.Projekt_Test.ToolTipText = "*tooltips_test";
            // 
            // ToolStripSeparator9
            // 
            this.ToolStripSeparator9.Name = "ToolStripSeparator9";
            this.ToolStripSeparator9.Size = new System.Drawing.Size(6, 39);
            // 
            // Bild_Neu
            // 
            this.Bild_Neu.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            this.Bild_Neu.Enabled = false;
            this.Bild_Neu.Image = global::ValvoTra.My.Resources.Resources._32x32_0030_Bild_Neu_1;
            this.Bild_Neu.ImageTransparentColor = System.Drawing.Color.Magenta;
            this.Bild_Neu.Name = "Bild_Neu";
            this.Bild_Neu.Size = new System.Drawing.Size(36, 36);
            this.Bild_Neu.Text = "*tooltips_newPic";
            // 
            // Bild_Editieren
            // 
            this.Bild_Editieren.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            this.Bild_Editieren.Enabled = false;
            this.Bild_Editieren.Image = ((System.Drawing.Image)(resources.GetObject("Bild_Editieren.Image")));
            this.Bild_Editieren.ImageTransparentColor = System.Drawing.Color.Magenta;
            this.Bild_Editieren.Name = "Bild_Editieren";
            this.Bild_Editieren.Size = new System.Drawing.Size(36, 36);
            this.Bild_Editieren.Text = "*tooltips_editPic";
            // 
            // Bild_Liste
            // 
            this.Bild_Liste.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            this.Bild_Liste.Enabled = false;
            this.Bild_Liste.Image = global::ValvoTra.My.Resources.Resources.Bild_Liste_32_32;
            this.Bild_Liste.ImageTransparentColor = System.Drawing.Color.Magenta;
            this.Bild_Liste.Name = "Bild_Liste";
            this.Bild_Liste.Size = new System.Drawing.Size(36, 36);
            this.Bild_Liste.Text = "*tooltips_picList";
            // 
            // SymbolManager_Aufrufen_ToolStripButton
            // 
            this.SymbolManager_Aufrufen_ToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            this.SymbolManager_Aufrufen_ToolStripButton.Enabled = false;
            this.SymbolManager_Aufrufen_ToolStripButton.Image = global::ValvoTra.My.Resources.Resources.Symbolmanager_32;
            this.SymbolManager_Aufrufen_ToolStripButton.ImageTransparentColor = System.Drawing.Color.Magenta;
            this.SymbolManager_Aufrufen_ToolStripButton.Name = "SymbolManager_Aufrufen_ToolStripButton";
            this.SymbolManager_Aufrufen_ToolStripButton.Size = new System.Drawing.Size(36, 36);
            this.SymbolManager_Aufrufen_ToolStripButton.Text = "*frmSymbolManager";
            // 
            // ToolStripSeparator10
            // 
            this.ToolStripSeparator10.Name = "ToolStripSeparator10";
            this.ToolStripSeparator10.Size = new System.Drawing.Size(6, 39);
            // 
            // Feld_Neu
            // 
            this.Feld_Neu.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            this.Feld_Neu.Enabled = false;
            this.Feld_Neu.Image = ((System.Drawing.Image)(resources.GetObject("Feld_Neu.Image")));
            this.Feld_Neu.ImageTransparentColor = System.Drawing.Color.Magenta;
            this.Feld_Neu.Name = "Feld_Neu";
            this.Feld_Neu.Size = new System.Drawing.Size(45, 36);
            this.Feld_Neu.Text = "ToolStripDropDownButton1";
            this.Feld_Neu.ToolTipText = "*tooltips_newField";
            // 
            // Feld_Editieren
            // 
            this.Feld_Editieren.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            this.Feld_Editieren.Enabled = false;
            this.Feld_Editieren.Image = ((System.Drawing.Image)(resources.GetObject("Feld_Editieren.Image")));
            this.Feld_Editieren.ImageTransparentColor = System.Drawing.Color.Magenta;
            this.Feld_Editieren.Name = "Feld_Editieren";
            this.Feld_Editieren.Size = new System.Drawing.Size(36, 36);
            this.Feld_Editieren.Text = "Feld Editieren";
            this.Feld_Editieren.ToolTipText = "*tooltips_fieldProperties";
            // 
            // Feld_kopieren
            // 
            this.Feld_kopieren.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            this.Feld_kopieren.Enabled = false;
            this.Feld_kopieren.Image = ((System.Drawing.Image)(resources.GetObject("Feld_kopieren.Image")));
            this.Feld_kopieren.ImageTransparentColor = System.Drawing.Color.Magenta;
            this.Feld_kopieren.Name = "Feld_kopieren";
            this.Feld_kopieren.Size = new System.Drawing.Size(36, 36);
            this.Feld_kopieren.Text = "Feld Kopieren";
            this.Feld_kopieren.ToolTipText = "*tooltips_copyField";
            // 
            // Feld_Cut
            // 
            this.Feld_Cut.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            this.Feld_Cut.Enabled = false;
            this.Feld_Cut.Image = ((System.Drawing.Image)(resources.GetObject("Feld_Cut.Image")));
            this.Feld_Cut.ImageTransparentColor = System.Drawing.Color.Magenta;
            this.Feld_Cut.Name = "Feld_Cut";
            this.Feld_Cut.Size = new System.Drawing.Size(36, 36);
            this.Feld_Cut.Text = "ToolStripButton1";
            this.Feld_Cut.ToolTipText = "*tooltips_cutField";
            // 
            // Feld_Paste
            // 
            this.Feld_Paste.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            this.Feld_Paste.Enabled = false;
            this.Feld_Paste.Image = ((System.Drawing.Image)(resources.GetObject("Feld_Paste.Image")));
            this.Feld_Paste.ImageTransparentColor = System.Drawing.Color.Magenta;
            this.Feld_Paste.Name = "Feld_Paste";
            this.Feld_Paste.Size = new System.Drawing.Size(36, 36);
            this.Feld_Paste.Text = "ToolStripButton2";
            this.Feld_Paste.ToolTipText = "*tooltips_pasteField";
            // 
            // Feld_Löschen
            // 
            this.Feld_Löschen.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            this.Feld_Löschen.Enabled = false;
            this.Feld_Löschen.Image = ((System.Drawing.Image)(resources.GetObject("Feld_Löschen.Image")));
            this.Feld_Löschen.ImageTransparentColor = System.Drawing.Color.Magenta;
            this.Feld_Löschen.Name = "Feld_Löschen";
            this.Feld_Löschen.Size = new System.Drawing.Size(36, 36);
            this.Feld_Löschen.Text = "Feld Löschen";
            this.Feld_Löschen.ToolTipText = "*tooltips_deleteField";
            // 
            // ToolStripSeparator47
            // 
            this.ToolStripSeparator47.Name = "ToolStripSeparator47";
            this.ToolStripSeparator47.Size = new System.Drawing.Size(6, 39);
            // 
            // mnuUndo
            // 
            this.mnuUndo.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            this.mnuUndo.Enabled = false;
            this.mnuUndo.Image = global::ValvoTra.My.Resources.Resources.Undo_32_32;
            this.mnuUndo.ImageTransparentColor = System.Drawing.Color.Magenta;
            this.mnuUndo.Name = "mnuUndo";
            this.mnuUndo.Size = new System.Drawing.Size(36, 36);
            this.mnuUndo.Text = "ToolStripButton1";
            this.mnuUndo.ToolTipText = "*tooltips_undo";
            // 
            // mnuRedo
            // 
            this.mnuRedo.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            this.mnuRedo.Enabled = false;
            this.mnuRedo.Image = global::ValvoTra.My.Resources.Resources.Redo_32_32;
            this.mnuRedo.ImageTransparentColor = System.Drawing.Color.Magenta;
            this.mnuRedo.Name = "mnuRedo";
            this.mnuRedo.Size = new System.Drawing.Size(36, 36);
            this.mnuRedo.Text = "ToolStripButton2";
            this.mnuRedo.ToolTipText = "*tooltips_redo";
            // 
            // ToolStripSeparator11
            // 
            this.ToolStripSeparator11.Name = "ToolStripSeparator11";
            this.ToolStripSeparator11.Size = new System.Drawing.Size(6, 39);
            // 
            // Kommunikation_einstellen
            // 
            this.Kommunikation_einstellen.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            this.Kommunikation_einstellen.Enabled = false;
            this.Kommunikation_einstellen.Image = ((System.Drawing.Image)(resources.GetObject("Kommunikation_einstellen.Image")));
            this.Kommunikation_einstellen.ImageTransparentColor = System.Drawing.Color.Magenta;
            this.Kommunikation_einstellen.Name = "Kommunikation_einstellen";
            this.Kommunikation_einstellen.Size = new System.Drawing.Size(36, 36);
            this.Kommunikation_einstellen.Text = "Kommunikation";
            this.Kommunikation_einstellen.ToolTipText = "*tooltips_channel";
            // 
            // VDF_Bearbeiten
            // 
            this.VDF_Bearbeiten.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            this.VDF_Bearbeiten.Enabled = false;
            this.VDF_Bearbeiten.Image = ((System.Drawing.Image)(resources.GetObject("VDF_Bearbeiten.Image")));
            this.VDF_Bearbeiten.ImageTransparentColor = System.Drawing.Color.Magenta;
            this.VDF_Bearbeiten.Name = "VDF_Bearbeiten";
            this.VDF_Bearbeiten.Size = new System.Drawing.Size(36, 36);
            this.VDF_Bearbeiten.Text = "VDF Bearbeiten";
            this.VDF_Bearbeiten.ToolTipText = "*tooltips_vdf";
            // 
            // ToolStripSeparator12
            // 
            this.ToolStripSeparator12.Name = "ToolStripSeparator12";
            this.ToolStripSeparator12.Size = new System.Drawing.Size(6, 39);
            // 
            // HTML_Bearbeiten
            // 
            this.HTML_Bearbeiten.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            this.HTML_Bearbeiten.Enabled = false;
            this.HTML_Bearbeiten.Image = ((System.Drawing.Image)(resources.GetObject("HTML_Bearbeiten.Image")));
            this.HTML_Bearbeiten.ImageTransparentColor = System.Drawing.Color.Magenta;
            this.HTML_Bearbeiten.Name = "HTML_Bearbeiten";
            this.HTML_Bearbeiten.Size = new System.Drawing.Size(36, 36);
            this.HTML_Bearbeiten.Text = "HTML-Einstellungen Bearbeiten";
            this.HTML_Bearbeiten.ToolTipText = "*tooltips_html";
            // 
            // Rezeptur_Bearbeiten
            // 
            this.Rezeptur_Bearbeiten.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            this.Rezeptur_Bearbeiten.Enabled = false;
            this.Rezeptur_Bearbeiten.Image = ((System.Drawing.Image)(resources.GetObject("Rezeptur_Bearbeiten.Image")));
            this.Rezeptur_Bearbeiten.ImageTransparentColor = System.Drawing.Color.Magenta;
            this.Rezeptur_Bearbeiten.Name = "Rezeptur_Bearbeiten";
            this.Rezeptur_Bearbeiten.Size = new System.Drawing.Size(36, 36);
            this.Rezeptur_Bearbeiten.Text = "Rezeptur Bearbeiten";
            this.Rezeptur_Bearbeiten.ToolTipText = "*tooltips_rezeptur";
            // 
            // Protokollierung_bearbeiten
            // 
            this.Protokollierung_bearbeiten.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            this.Protokollierung_bearbeiten.Enabled = false;
            this.Protokollierung_bearbeiten.Image = ((System.Drawing.Image)(resources.GetObject("Protokollierung_bearbeiten.Image")));
            this.Protokollierung_bearbeiten.ImageTransparentColor = System.Drawing.Color.Magenta;
            this.Protokollierung_bearbeiten.Name = "Protokollierung_bearbeiten";
            this.Protokollierung_bearbeiten.Size = new System.Drawing.Size(36, 36);
            this.Protokollierung_bearbeiten.Text = "Protokollierung Bearbeiten";
            this.Protokollierung_bearbeiten.ToolTipText = "*tooltips_protokollierung";
            // 
            // Meldesystem_Bearbeiten
            // 
            this.Meldesystem_Bearbeiten.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            this.Meldesystem_Bearbeiten.Enabled = false;
            this.Meldesystem_Bearbeiten.Image = ((System.Drawing.Image)(resources.GetObject("Meldesystem_Bearbeiten.Image")));
            this.Meldesystem_Bearbeiten.ImageTransparentColor = System.Drawing.Color.Magenta;
            this.Meldesystem_Bearbeiten.Name = "Meldesystem_Bearbeiten";
            this.Meldesystem_Bearbeiten.Size = new System.Drawing.Size(36, 36);
            this.Meldesystem_Bearbeiten.Text = "Meldesystem Bearbeiten";
            this.Meldesystem_Bearbeiten.ToolTipText = "*tooltips_meldesystem";
            // 
            // ToolStripSeparator13
            // 
            this.ToolStripSeparator13.Name = "ToolStripSeparator13";
            this.ToolStripSeparator13.Size = new System.Drawing.Size(6, 39);
            // 
            // ScriptEditor_Aufrufen
            // 
            this.ScriptEditor_Aufrufen.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            this.ScriptEditor_Aufrufen.Enabled = false;
            this.ScriptEditor_Aufrufen.Image = ((System.Drawing.Image)(resources.GetObject("ScriptEditor_Aufrufen.Image")));
            this.ScriptEditor_Aufrufen.ImageTransparentColor = System.Drawing.Color.Magenta;
            this.ScriptEditor_Aufrufen.Name = "ScriptEditor_Aufrufen";
            this.ScriptEditor_Aufrufen.Size = new System.Drawing.Size(36, 36);
            this.ScriptEditor_Aufrufen.Text = "Lannetec Skript-Editor";
            this.ScriptEditor_Aufrufen.ToolTipText = "*tooltips_scripteditor";
            // 
            // FB_Editor_ToolStripButton
            // 
            this.FB_Editor_ToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            this.FB_Editor_ToolStripButton.Enabled = false;
            this.FB_Editor_ToolStripButton.Image = global::ValvoTra.My.Resources.Resources.Funktionsbaustein_e_32;
            this.FB_Editor_ToolStripButton.ImageTransparentColor = System.Drawing.Color.Magenta;
            this.FB_Editor_ToolStripButton.Name = "FB_Editor_ToolStripButton";
            this.FB_Editor_ToolStripButton.Size = new System.Drawing.Size(36, 36);
            this.FB_Editor_ToolStripButton.Text = "*FB_Manager";
            // 
            // ToolStripSeparator48
            // 
            this.ToolStripSeparator48.Name = "ToolStripSeparator48";
            this.ToolStripSeparator48.Size = new System.Drawing.Size(6, 39);
            // 
            // FieldtypechartToolStripMenuItem
            // 
            this.FieldtypechartToolStripMenuItem.Name = "FieldtypechartToolStripMenuItem";
            this.FieldtypechartToolStripMenuItem.Size = new System.Drawing.Size(228, 22);
            this.FieldtypechartToolStripMenuItem.Text = "*field_type_chart";
            // 
            // ToolStripSeparator3
            // 
            this.ToolStripSeparator3.Name = "ToolStripSeparator3";
            this.ToolStripSeparator3.Size = new System.Drawing.Size(6, 39);
            // 
            // ToolStripSeparator1
            // 
            this.ToolStripSeparator1.Name = "ToolStripSeparator1";
            this.ToolStripSeparator1.Size = new System.Drawing.Size(6, 39);
            // 
            // ToolStripSeparator2
            // 
            this.ToolStripSeparator2.Name = "ToolStripSeparator2";
            this.ToolStripSeparator2.Size = new System.Drawing.Size(6, 39);
            // 
            // ToolStripSeparator4
            // 
            this.ToolStripSeparator4.Name = "ToolStripSeparator4";
            this.ToolStripSeparator4.Size = new System.Drawing.Size(6, 39);
            // 
            // ToolStripSeparator5
            // 
            this.ToolStripSeparator5.Name = "ToolStripSeparator5";
            this.ToolStripSeparator5.Size = new System.Drawing.Size(6, 39);
            // 
            // ToolStripSeparator7
            // 
            this.ToolStripSeparator7.Name = "ToolStripSeparator7";
            this.ToolStripSeparator7.Size = new System.Drawing.Size(6, 39);
            // 
            // ToolStripSeparator6
            // 
            this.ToolStripSeparator6.Name = "ToolStripSeparator6";
            this.ToolStripSeparator6.Size = new System.Drawing.Size(6, 39);
            // 
            // SaveFileDialog1
            // 
            this.SaveFileDialog1.DefaultExt = "Prj";
            this.SaveFileDialog1.Filter = "LanneTec-Projektdateien|*.Prj";
            // 
            // Status
            // 
            this.Status.BackColor = System.Drawing.Color.FromArgb(222, 222, 222);
            this.Status.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.Label1,
            this.Label2,
            this.lblImageSize,
            this.Label3,
            this.Label4,
            this.lblTimeStamp});
            this.Status.Location = new System.Drawing.Point(0, 616);
            this.Status.Name = "Status";
            this.Status.Size = new System.Drawing.Size(1195, 29);
            this.Status.SizingGrip = false;
            this.Status.TabIndex = 15;
            this.Status.Text = "StatusStrip1";
            // 
            // Label1
            // 
            this.Label1.AutoSize = false;
            this.Label1.BorderSides = System.Windows.Forms.ToolStripStatusLabelBorderSides.Right;
            this.Label1.BorderStyle = System.Windows.Forms.Border3DStyle.Etched;
            this.Label1.Image = ((System.Drawing.Image)(resources.GetObject("Label1.Image")));
            this.Label1.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft;
            this.Label1.Name = "Label1";
            this.Label1.Size = new System.Drawing.Size(90, 24);
            // 
            // Label2
            // 
            this.Label2.AutoSize = false;
            this.Label2.BorderSides = System.Windows.Forms.ToolStripStatusLabelBorderSides.Right;
            this.Label2.BorderStyle = System.Windows.Forms.Border3DStyle.Etched;
            this.Label2.Image = ((System.Drawing.Image)(resources.GetObject("Label2.Image")));
            this.Label2.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft;
            this.Label2.Name = "Label2";
            this.Label2.Size = new System.Drawing.Size(90, 24);
            // 
            // lblImageSize
            // 
            this.lblImageSize.BorderSides = System.Windows.Forms.ToolStripStatusLabelBorderSides.Right;
            this.lblImageSize.Image = global::ValvoTra.My.Resources.Resources._16_16_Bildformat;
            this.lblImageSize.Name = "lblImageSize";
            this.lblImageSize.Size = new System.Drawing.Size(45, 24);
            this.lblImageSize.Text = "0x0";
            // 
            // Label3
            // 
            this.Label3.BorderStyle = System.Windows.Forms.Border3DStyle.Etched;
            this.Label3.Image = global::ValvoTra.My.Resources.Resources.Cursor_16_16;
            this.Label3.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft;
            this.Label3.Name = "Label3";
            this.Label3.Size = new System.Drawing.Size(16, 24);
            // 
            // Label4
            // 
            this.Label4.Image = global::ValvoTra.My.Resources.Resources._16x16_Projekt_Speichern;
            this.Label4.Name = "Label4";
            this.Label4.Size = new System.Drawing.Size(16, 24);
            this.Label4.Visible = false;
            // 
            // lblTimeStamp
            // 
            this.lblTimeStamp.Image = global::ValvoTra.My.Resources.Resources._16_16_Zeit;
            this.lblTimeStamp.ImageAlign = System.Drawing.ContentAlignment.MiddleRight;
            this.lblTimeStamp.Name = "lblTimeStamp";
            this.lblTimeStamp.Size = new System.Drawing.Size(939, 24);
            this.lblTimeStamp.Spring = true;
            this.lblTimeStamp.Text = "--";
            this.lblTimeStamp.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
            // 
            // dockPanel
            // 
            this.dockPanel.ActiveAutoHideContent = null;
            this.dockPanel.ActiveDocumentTabColorEnd = System.Drawing.Color.FromArgb(0, 114, 188);
            this.dockPanel.ActiveDocumentTabColorStart = System.Drawing.Color.FromArgb(246, 246, 246);
            this.dockPanel.ActiveToolWindowTabColor = System.Drawing.Color.FromArgb(123, 180, 217);
            this.dockPanel.AllowDrop = true;
            this.dockPanel.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
                        | System.Windows.Forms.AnchorStyles.Left) 
                        | System.Windows.Forms.AnchorStyles.Right)));
            this.dockPanel.BackColor = System.Drawing.Color.FromArgb(222, 222, 222);
            this.dockPanel.DockBottomPortion = 150D;
            this.dockPanel.DockLeftPortion = 200D;
            this.dockPanel.DockPaneStripBackColor = System.Drawing.Color.FromArgb(222, 222, 222);
            this.dockPanel.DockRightPortion = 200D;
            this.dockPanel.DockTopPortion = 150D;
            this.dockPanel.Font = new System.Drawing.Font("Tahoma", 11F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.World, ((byte)(0)));
            this.dockPanel.ForeColor = System.Drawing.SystemColors.ControlText;
            this.dockPanel.InactiveDocumentMouseOverTabcolorEnd = System.Drawing.Color.FromArgb(123, 180, 217);
            this.dockPanel.InactiveDocumentMouseOverTabcolorStart = System.Drawing.Color.FromArgb(246, 246, 246);
            this.dockPanel.InactiveDocumentTabColorEnd = System.Drawing.Color.Gray;
            this.dockPanel.InactiveDocumentTabColorStart = System.Drawing.Color.FromArgb(222, 222, 222);
            this.dockPanel.InactiveToolWindowMouseOverTabcolorEnd = System.Drawing.Color.FromArgb(123, 180, 217);
            this.dockPanel.InactiveToolWindowMouseOverTabcolorStart = System.Drawing.Color.FromArgb(246, 246, 246);
            this.dockPanel.Location = new System.Drawing.Point(0, 63);
            this.dockPanel.Name = "dockPanel";
            this.dockPanel.RightToLeftLayout = true;
            this.dockPanel.ShowDocumentIcon = true;
            this.dockPanel.Size = new System.Drawing.Size(1195, 559);
            this.dockPanel.TabIndex = 19;
            // 
            // tmrMemory
            // 
            this.tmrMemory.Interval = 60000;
            // 
            // Timer1
            // 
            this.Timer1.Enabled = true;
            this.Timer1.Interval = 1000;
            // 
            // Timer_Handle_überwachung
            // 
            this.Timer_Handle_überwachung.Enabled = true;
            this.Timer_Handle_überwachung.Interval = 10000;
            // 
            // frmMain
            // 
            this.AutoScaleBaseSize = new System.Drawing.Size(5, 13);
            this.BackColor = System.Drawing.SystemColors.Control;
            this.ClientSize = new System.Drawing.Size(1195, 645);
            this.Controls.Add(this.dockPanel);
            this.Controls.Add(this.Status);
            this.Controls.Add(this.ToolbarPanel);
            this.HelpButton = true;
            this.Icon = ((System.Drawing.Icon)(resources.GetObject("$this.Icon")));
            this.IsMdiContainer = true;
            this.KeyPreview = true;
            this.Name = "frmMain";
            this.StartPosition = System.Windows.Forms.FormStartPosition.Manual;
            this.Text = "CALLARO Editor";
            this.ToolbarPanel.ResumeLayout(false);
            this.ToolbarPanel.PerformLayout();
            this.MainMenu.ResumeLayout(false);
            this.MainMenu.PerformLayout();
            this.ToolStrip1.ResumeLayout(false);
            this.ToolStrip1.PerformLayout();
            this.Status.ResumeLayout(false);
            this.Status.PerformLayout();
            this.ResumeLayout(false);
            this.PerformLayout();

        }

    }
}
