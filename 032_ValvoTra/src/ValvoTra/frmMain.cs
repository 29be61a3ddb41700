#pragma warning disable 108

namespace ValvoTra
{
	using System.Collections.Generic;
	using System.Windows.Forms;
	using WeifenLuo.WinFormsUI.Docking;

	public partial class frmMain : System.Windows.Forms.Form
	{
		/// <summary>
		/// Starts as false because C# zero-initialises fields and no initialiser is given here, so
		/// any startup logic that reads it sees false until something sets it.
		/// </summary>
		private bool _forceChangeFlagOnStartup;

		/// <summary>
		/// NewWidth, Newheight and NewSize are public fields, not properties. Any code holding the
		/// form can write them directly, and nothing here checks the range or keeps the three
		/// consistent. Until assigned they hold 0, 0 and false.
		/// </summary>
		public int NewWidth;
		public int Newheight;
		public bool NewSize;
		public int m_HelpTopicID;
		/// <summary>
		/// This stays null until a picture is assigned. Code that reads it must handle the case
		/// where no picture has been set yet.
		/// </summary>
		private FrmBild _currentPic;
		/// <summary>
		/// This is null until it is created. Any undo or redo call made before that would need a
		/// null check.
		/// </summary>
		private UndoRedoStack _undoRedoStack;

		private Panel ToolbarPanel;
		private ToolStripSeparator ToolStripSeparator3;
		private ToolStripSeparator ToolStripSeparator1;
		private ToolStripSeparator ToolStripSeparator2;
		private ToolStripSeparator ToolStripSeparator4;
		private ToolStripSeparator ToolStripSeparator5;
		private ToolStripSeparator ToolStripSeparator7;
		private ToolStripSeparator ToolStripSeparator6;
		private SaveFileDialog SaveFileDialog1;
		private LanneTecMenuStrip MainMenu;
		private ToolStripMenuItem ProjectGenerellToolStripMenuItem;
		private ToolStripMenuItem ProjectNewToolStripMenuItem;
		private ToolStripMenuItem ProjectOpenToolStripMenuItem;
		private ToolStripMenuItem ProjectSaveToolStripMenuItem;
		private ToolStripMenuItem ProjectSaveAsToolStripMenuItem;
		private ToolStripMenuItem ProjectDeleteToolStripMenuItem;
		private ToolStripMenuItem ProjectImportToolStripMenuItem;
		private ToolStripMenuItem ProjectExportToolStripMenuItem;
		private ToolStripMenuItem ProjectPropertiesMenuToolStripMenuItem;
		private ToolStripMenuItem ProjectExitToolStripMenuItem;
		private ToolStripMenuItem PictureGenerellToolStripMenuItem;
		private ToolStripMenuItem PictureNewToolStripMenuItem;
		private ToolStripMenuItem PictureEditToolStripMenuItem;
		private ToolStripMenuItem PictureListToolStripMenuItem;
		private ToolStripMenuItem PictureChangeNameToolStripMenuItem;
		private ToolStripMenuItem PictureCopyToolStripMenuItem;
		private ToolStripMenuItem PictureDeleteToolStripMenuItem;
		private ToolStripMenuItem PictureChangeSizeToolStripMenuItem;
		private ToolStripMenuItem PictureFixFieldsToolStripMenuItem;
		private ToolStripMenuItem PictureMirrorVerticalToolStripMenuItem;
		private ToolStripMenuItem PictureMirrorHorizontalToolStripMenuItem;
		private ToolStripMenuItem ContainerGenerellToolStripMenuItem;
		private ToolStripMenuItem ContainerInsertInPictureToolStripMenuItem;
		private ToolStripMenuItem ContainerRemovefromPictureToolStripMenuItem;
		private ToolStripMenuItem ContainerEditBackGroundPictureToolStripMenuItem;
		private ToolStripMenuItem ContainerListToolStripMenuItem;
		private ToolStripMenuItem ContainerChangeNameToolStripMenuItem;
		private ToolStripMenuItem ContainerCopyToolStripMenuItem;
		private ToolStripMenuItem ContainerDeleteToolStripMenuItem;
		private ToolStripMenuItem ContainerMirrorVerticalToolStripMenuItem;
		private ToolStripMenuItem ContainerMirrorHorizontalToolStripMenuItem;
		private ToolStripMenuItem FieldGenerellToolStripMenuItem;
		private ToolStripMenuItem FieldNewToolStripMenuItem;
		private ToolStripMenuItem FieldCutToolStripMenuItem;
		private ToolStripMenuItem FieldPropertiesToolStripMenuItem;
		private ToolStripMenuItem FieldDeleteToolStripMenuItem;
		private ToolStripMenuItem FieldCopytoClipToolStripMenuItem;
		private ToolStripMenuItem FieldPastefromClipboardToolStripMenuItem;
		private ToolStripMenuItem FieldBurnInToolStripMenuItem;
		private ToolStripMenuItem FieldSaveasContainerToolStripMenuItem;
		private ToolStripMenuItem FieldSearchToolStripMenuItem;
		private ToolStripMenuItem FieldCountToolStripMenuItem;
		private ToolStripMenuItem FieldNumberingToolStripMenuItem;
		private ToolStripMenuItem FieldMacroLoadToolStripMenuItem;
		private ToolStripMenuItem FieldMacroSaveToolStripMenuItem;
		private ToolStripMenuItem FieldMacroDeleteToolStripMenuItem;
		private ToolStripMenuItem TextGenerellToolStripMenuItem;
		private ToolStripMenuItem TextFieldToolStripMenuItem;
		private ToolStripMenuItem TextInfoToolStripMenuItem;
		private ToolStripMenuItem TextAlarmToolStripMenuItem;
		private ToolStripMenuItem TextAuthToolStripMenuItem;
		private ToolStripMenuItem CommunicationGenerellToolStripMenuItem;
		private ToolStripMenuItem CommunicationChannelToolStripMenuItem;
		private ToolStripMenuItem CommunicationVDFToolStripMenuItem;
		private ToolStripMenuItem CommunicationPVQueryToolStripMenuItem;
		private ToolStripMenuItem CommunicationPVMoveToolStripMenuItem;
		private ToolStripMenuItem OptionGenerellToolStripMenuItem;
		private ToolStripMenuItem OptionReceptToolStripMenuItem;
		private ToolStripMenuItem OptionProtocollToolStripMenuItem;
		private ToolStripMenuItem OptionMeldesystemToolStripMenuItem;
		private ToolStripMenuItem OptionHTMLToolStripMenuItem;
		private ToolStripMenuItem OptionScriptEditorToolStripMenuItem;
		private ToolStripMenuItem OptionPrintFontsToolStripMenuItem;
		private ToolStripMenuItem OptionEditorSettingsToolStripMenuItem;
		private ToolStripMenuItem AppearanceGenerellToolStripMenuItem;
		private ToolStripMenuItem AppearanceZoomToolStripMenuItem;
		private ToolStripMenuItem AppearanceZoom1xToolStripMenuItem;
		private ToolStripMenuItem AppearanceZoom2xToolStripMenuItem;
		private ToolStripMenuItem AppearanceZoom4xToolStripMenuItem;
		private ToolStripMenuItem AppearanceZoom8xToolStripMenuItem;
		private ToolStripMenuItem AppearanceSymbolBarToolStripMenuItem;
		private ToolStripMenuItem AppearanceFieldBarToolStripMenuItem;
		private ToolStripMenuItem AppearancePictureBarToolStripMenuItem;
		private ToolStripMenuItem AppearanceFieldPropertiesToolStripMenuItem;
		private ToolStripMenuItem AppearanceResetToolStripMenuItem;
		private ToolStripMenuItem HelpGenerellToolStripMenuItem;
		private ToolStripMenuItem HelpContentToolStripMenuItem;
		private ToolStripMenuItem HelpWebsiteToolStripMenuItem;
		private ToolStripMenuItem HelpEmailToolStripMenuItem;
		private ToolStripMenuItem HelpAboutToolStripMenuItem;
		private ToolStripMenuItem ProjectPrintToolStripMenuItem;
		private ToolStripMenuItem TextOnlineToolStripMenuItem;
		private ToolStripMenuItem AppearanceToolboxToolStripMenuItem;
		private ToolStripMenuItem LayerGenerellToolStripMenuItem;
		/// <summary>
		/// Layer0 to Layer10, LayerAll and LayerAllOff use LanneTecToolStripMenuItem. Layer11 to
		/// Layer15 are declared as plain ToolStripMenuItem. Code that treats all layer entries
		/// alike through the LanneTecToolStripMenuItem type can only reach the first group without
		/// a cast.
		/// </summary>
		private LanneTecToolStripMenuItem Layer1ToolStripMenuItem;
		private LanneTecToolStripMenuItem Layer2ToolStripMenuItem;
		private LanneTecToolStripMenuItem Layer3ToolStripMenuItem;
		private LanneTecToolStripMenuItem Layer4ToolStripMenuItem;
		private LanneTecToolStripMenuItem Layer5ToolStripMenuItem;
		private LanneTecToolStripMenuItem Layer6ToolStripMenuItem;
		private LanneTecToolStripMenuItem Layer7ToolStripMenuItem;
		private LanneTecToolStripMenuItem Layer8ToolStripMenuItem;
		private LanneTecToolStripMenuItem Layer9ToolStripMenuItem;
		private LanneTecToolStripMenuItem Layer10ToolStripMenuItem;
		private LanneTecToolStripMenuItem LayerAllToolStripMenuItem;
		private ToolStripMenuItem SymbolManager_Aufruf_ToolStripMenuItem;
		private ToolStripSeparator ToolStripSeparator17;
		private ToolStripSeparator ToolStripSeparator18;
		private ToolStripSeparator ToolStripSeparator20;
		private ToolStripSeparator ToolStripSeparator22;
		private ToolStripSeparator ToolStripSeparator21;
		private ToolStripSeparator ToolStripSeparator23;
		private ToolStripSeparator ToolStripSeparator24;
		private ToolStripMenuItem FieldBurnInFullToolStripMenuItem;
		private ToolStripMenuItem FieldBurnInBorderToolStripMenuItem;
		private ToolStripSeparator ToolStripSeparator26;
		private ToolStripSeparator ToolStripSeparator25;
		private ToolStripSeparator ToolStripSeparator27;
		private ToolStripSeparator ToolStripSeparator28;
		private ToolStripSeparator ToolStripSeparator30;
		private ToolStripSeparator ToolStripSeparator31;
		private ToolStripSeparator ToolStripSeparator33;
		private ToolStripSeparator ToolStripSeparator32;
		private ToolStripSeparator ToolStripSeparator34;
		private ToolStripSeparator ToolStripSeparator35;
		private ToolStripSeparator ToolStripSeparator36;
		private ToolStripMenuItem FieldtypedezimalToolStripMenuItem;
		private ToolStripMenuItem FieldtypeschalterToolStripMenuItem;
		private ToolStripMenuItem FieldtypetasterToolStripMenuItem;
		private ToolStripMenuItem FieldtypebitschalterToolStripMenuItem;
		private ToolStripMenuItem FieldtypemeldetextToolStripMenuItem;
		private ToolStripMenuItem FieldtypeanalogbalkenToolStripMenuItem;
		private ToolStripMenuItem FieldtypezeitToolStripMenuItem;
		private ToolStripMenuItem FieldtypedatumToolStripMenuItem;
		private ToolStripMenuItem FieldtypeasciistringToolStripMenuItem;
		private ToolStripMenuItem FieldtypekreiszeigerToolStripMenuItem;
		private ToolStripSeparator ToolStripSeparator37;
		private ToolStripMenuItem FieldtypemenuToolStripMenuItem;
		/// <summary>
		/// Identifiers with umlauts are legal in C#. The source file must be saved in an encoding
		/// that keeps them, or these names stop matching their uses in other files of the class.
		/// </summary>
		private ToolStripMenuItem FieldtypemenüschalterToolStripMenuItem;
		private ToolStripMenuItem FieldtypeapplikationendeToolStripMenuItem;
		private ToolStripMenuItem FieldtypeaufrufToolStripMenuItem;
		private ToolStripMenuItem FieldtyperezeptToolStripMenuItem;
		private ToolStripMenuItem FieldrezeptrezeptladenToolStripMenuItem;
		private ToolStripMenuItem FieldrezeptrezeptspeichernToolStripMenuItem;
		private ToolStripMenuItem FieldrezeptrezeptlöschenToolStripMenuItem;
		private ToolStripMenuItem FieldtypereportsToolStripMenuItem;
		private ToolStripMenuItem FieldreporttextToolStripMenuItem;
		private ToolStripMenuItem FieldreportdbToolStripMenuItem;
		private ToolStripSeparator ToolStripSeparator38;
		private ToolStripMenuItem FieldtypeformfarbschalterToolStripMenuItem;
		private ToolStripMenuItem FieldtypesymbolanimationToolStripMenuItem;
		private ToolStripMenuItem FieldtypetabelleToolStripMenuItem;
		private ToolStripMenuItem FieldtypelinienanimationToolStripMenuItem;
		private ToolStripMenuItem FieldtypeproformatToolStripMenuItem;
		private ToolStripMenuItem FieldtypebildformatToolStripMenuItem;
		private ToolStripMenuItem FieldtypetastentransferToolStripMenuItem;
		private ToolStripMenuItem FieldtypeprotokollblockToolStripMenuItem;
		private ToolStripMenuItem FieldtypebezeichnungToolStripMenuItem;
		private ToolStripMenuItem FieldtypemediaToolStripMenuItem;
		private ToolStripSeparator ToolStripSeparator39;
		private ToolStripMenuItem FieldtypemeldestatistikToolStripMenuItem;
		private ToolStripMenuItem ProjectTestToolStripMenuItem;
		private ToolStripSeparator ToolStripSeparator40;
		private ToolStripMenuItem Appearance_ToolTipsToolStripMenuItem;
		private ToolStripMenuItem FieldNumberingHorizontalToolStripMenuItem;
		private ToolStripMenuItem FieldNumberingVertikalToolStripMenuItem;
		private ToolStripMenuItem Container_NewToolStripMenuItem;
		private ToolStripMenuItem Project_ChangePicSizeToolStripMenuItem;
		private ToolStripMenuItem UpdateToolStripMenuItem;
		private ToolStripSeparator ToolStripSeparator41;
		private ToolStripMenuItem Appearance_Raster;
		private ToolStripMenuItem Appearance_IntelliVDF;
		private ToolStripSeparator ToolStripSeparator14;
		private ToolStripMenuItem ContainerChangeSizeToolStripMenuItem;
		private ToolStripMenuItem AppearanceRasterInactiveToolStripMenuItem;
		private ToolStripSeparator ToolStripSeparator42;
		private ToolStripMenuItem RasterAbstand5ToolStripMenuItem;
		private ToolStripMenuItem RasterAbstand10ToolStripMenuItem;
		private ToolStripMenuItem RasterAbstand15ToolStripMenuItem;
		private ToolStripMenuItem RasterAbstand20ToolStripMenuItem;
		private ToolStripMenuItem RasterAbstand25ToolStripMenuItem;
		/// <summary>
		/// The layer properties entry shares the LanneTecToolStripMenuItem type with the numbered
		/// layers, not the plain type used by the other menus.
		/// </summary>
		private LanneTecToolStripMenuItem LayereigenschaftenToolStripMenuItem;
		private StatusStrip Status;
		private ToolStripStatusLabel Label1;
		private ToolStripStatusLabel Label2;
		private ToolStripStatusLabel Label3;
		/// <summary>
		/// The main toolbar and the main menu use the LanneTec derived strip types rather than the
		/// stock ToolStrip and MenuStrip.
		/// </summary>
		private LanneTecToolStrip ToolStrip1;
		private ToolStripButton Projekt_Neuanlegen;
		private ToolStripButton Projekt_Öffnen;
		private ToolStripButton Projekt_Speichern;
		private ToolStripSeparator ToolStripSeparator8;
		private ToolStripButton Projekt_Test;
		private ToolStripSeparator ToolStripSeparator9;
		private ToolStripButton Bild_Neu;
		private ToolStripButton Bild_Editieren;
		private ToolStripButton Bild_Liste;
		private ToolStripSeparator ToolStripSeparator10;
		/// <summary>
		/// This is the only drop-down button on the toolbar. Its entries come from its
		/// DropDownItems, not from a Click on the button itself.
		/// </summary>
		private ToolStripDropDownButton Feld_Neu;
		private ToolStripButton Feld_Editieren;
		private ToolStripButton Feld_kopieren;
		private ToolStripButton Feld_Cut;
		private ToolStripButton Feld_Paste;
		private ToolStripButton Feld_Löschen;
		private ToolStripSeparator ToolStripSeparator11;
		private ToolStripButton Kommunikation_einstellen;
		private ToolStripButton VDF_Bearbeiten;
		private ToolStripSeparator ToolStripSeparator12;
		private ToolStripButton HTML_Bearbeiten;
		private ToolStripButton Rezeptur_Bearbeiten;
		private ToolStripButton Protokollierung_bearbeiten;
		private ToolStripButton Meldesystem_Bearbeiten;
		private ToolStripSeparator ToolStripSeparator13;
		private ToolStripButton ScriptEditor_Aufrufen;
		private ToolStripMenuItem AppearanceRasterVisibleToolStripMenuItem;
		private ToolStripMenuItem ProjectSendFilesToolStripMenuItem;
		private ToolStripStatusLabel Label4;
		/// <summary>
		/// Docked windows are hosted in this panel. Code that adds or searches dock content needs
		/// it to exist first.
		/// </summary>
		private DockPanel dockPanel;
		private ToolStripMenuItem PictureEditStdAppToolStripMenuItem;
		private LanneTecToolStripMenuItem Layer0ToolStripMenuItem;
		private LanneTecToolStripMenuItem LayerAllOffToolStripMenuItem;
		private ToolStripSeparator ToolStripSeparator43;
		private ToolStripSeparator ToolStripSeparator19;
		private ToolStripMenuItem ContainerEditBackGroundPictureStdAppToolStripMenuItem;
		private ToolStripSeparator ToolStripSeparator44;
		private ToolStripMenuItem PictureInsertContainerToolStripMenuItem;
		private ToolStripMenuItem PictureRemoveContainerToolStripMenuItem;
		private ToolStripMenuItem FieldCopyDirectToolStripMenuItem;
		private ToolStripMenuItem Communication_VarWizardToolStrip;
		/// <summary>
		/// Windows Forms timers raise Tick on the UI thread, so their handlers may touch controls
		/// directly. A handler that runs long blocks the whole window while it runs.
		/// </summary>
		private System.Windows.Forms.Timer tmrMemory;
		private ToolStripMenuItem AppearanceFullScreenToolStripMenuItem;
		private ToolStripSeparator ToolStripSeparator45;
		private ToolStripMenuItem OptionFontReplacementToolStripMenuItem;
		private ToolStripMenuItem ProjectGetFilesToolStripMenuItem;
		private ToolStripMenuItem HelpOnlineSupportToolStripMenuItem;
		private ToolStripMenuItem Layer11ToolStripMenuItem;
		private ToolStripMenuItem Layer12ToolStripMenuItem;
		private ToolStripMenuItem Layer13ToolStripMenuItem;
		private ToolStripMenuItem Layer14ToolStripMenuItem;
		private ToolStripMenuItem Layer15ToolStripMenuItem;
		private ToolStripStatusLabel lblTimeStamp;
		/// <summary>
		/// Timer1, Timer2, tmrMemory and Timer_Handle_überwachung are separate timers. Each one
		/// starts and stops on its own, and disposing the form does not stop a timer that is not in
		/// the components container.
		/// </summary>
		private System.Windows.Forms.Timer Timer1;
		private ToolStripMenuItem FieldtypelinienschreiberToolStripMenuItem;
		private ToolStripMenuItem FieldtypeskalaToolStripMenuItem;
		private ToolStripMenuItem CommunicationDBConnections;
		private ToolStripMenuItem FieldtypeDBProviderToolStripMenuItem;
		private ToolStripMenuItem FieldtypesystemfeldToolStripMenuItem;
		private ToolStripMenuItem FieldtypelogviewToolStripMenuItem;
		private ToolStripStatusLabel lblImageSize;
		private ToolStripMenuItem HelpForumToolStripMenuItem;
		private ToolStripButton mnuUndo;
		private ToolStripButton mnuRedo;
		private ToolStripSeparator ToolStripSeparator46;
		private ToolStripMenuItem FieldRedoToolStripMenuItem;
		private ToolStripMenuItem FieldUndoToolStripMenuItem;
		private ToolStripSeparator ToolStripSeparator47;
		private ToolStripMenuItem RefreshFieldsInPictureZORDER_ToolStripMenuItem2;
		private ToolStripMenuItem TextReportToolStripMenuItem;
		private ToolStripMenuItem TextLWHeadersToolStripMenuItem;
		private ToolStripMenuItem PictureGesturesToolStripMenuItem;
		private ToolStripSeparator ToolStripSeparator29;
		private ToolStripMenuItem ToolStripMenuItem2;
		private ToolStripMenuItem FieldStylesToolStripMenuItem;
		private ToolStripSeparator ToolStripSeparator48;
		private ToolStripButton SymbolManager_Aufrufen_ToolStripButton;
		private ToolStripButton FB_Editor_ToolStripButton;
		private ToolStripMenuItem HelpSysInfoToolStripMenuItem;
		private ToolStripMenuItem FBToolStripMenuItem;
		private ToolStripMenuItem FielddiagramsToolStripMenuItem;
		private ToolStripMenuItem FieldtypeChartToolStripMenuItem1;
		private ToolStripMenuItem FieldtypeliniendiagrammToolStripMenuItem;
		private ToolStripMenuItem FieldtypeTimelineToolStripMenuItem;
		private ToolStripMenuItem Project_PathopenToolStripMenuItem;
		private ToolStripMenuItem ExportProjectSanddeleteToolStripMenuItem;
		private ToolStripMenuItem AppearanceTreeviewToolStripMenuItem;
		private ToolStripSeparator ToolStripSeparator49;
		private ToolStripMenuItem FrmFeldtexteVerschiebenToolStripMenuItem;
		private ToolStripMenuItem FrmFeldtexteVerschiebenToolStripMenuItem1;
		private System.Windows.Forms.Timer Timer_Handle_überwachung;
		private ToolStripMenuItem PictureNavigationToolStripMenuItem;
		private ToolStripMenuItem field_SelectAll;
		private ToolStripMenuItem field_InvertSelection;
		private ToolStripSeparator ToolStripSeparator50;
		private ToolStripMenuItem FrmWhitelistToolStripMenuItem;
		private ToolStripMenuItem FrmFieldMoveDuplicateToolStripMenuItem;
		private System.Windows.Forms.Timer Timer2;
		private ToolStripMenuItem CommunicationChannelQueryToolStripMenuItem;
		private ToolStripMenuItem FieldtypechartToolStripMenuItem;
		/// <summary>
		/// This is the designer container. Components added to it are disposed with it, so a
		/// component created outside it needs its own disposal.
		/// </summary>
		private System.ComponentModel.IContainer components;
		private OpenFileDialog OpenFileDialog1;
		/// <summary>
		/// This list is null until it is created. Together with m_DockWindowIndex it tracks dock
		/// content. The index starts at 0, and that is only a valid position once the list has at
		/// least one entry.
		/// </summary>
		private List<IDockContent> m_DockWindowList;
		/// <summary>
		/// Keep this index inside 0 to Count - 1 of m_DockWindowList before using it. Removing
		/// entries from the list can leave it pointing past the end.
		/// </summary>
		private int m_DockWindowIndex;
		/// <summary>
		/// This is null until assigned. An XmlReader created with null settings falls back to the
		/// default settings, not to whatever is configured here.
		/// </summary>
		private System.Xml.XmlReaderSettings Mysettings;
	}
}
