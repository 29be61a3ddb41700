#pragma warning disable 108

namespace ValvoTra
{
	using System.Collections.Generic;
	using System.Windows.Forms;
	using WeifenLuo.WinFormsUI.Docking;

	public partial class frmMain : System.Windows.Forms.Form
	{
		// Statische lokale Variablen der Fensteraufbau-Funktionen (GetContentFromPersistString*, LockAndLoadPictures).
		private Microsoft.VisualBasic.CompilerServices.StaticLocalInitFlag pr;
		private Microsoft.VisualBasic.CompilerServices.StaticLocalInitFlag pu;
		private int pp;
		private int pq;
		private frmLoading pw;
		/// <summary>
		/// With no initializer this starts as false and stays false until other code of the class
		/// sets it.
		/// </summary>
		private bool _forceChangeFlagOnStartup;

		/// <summary>
		/// These three are public fields, not properties, so any code holding the form can write
		/// them with no range check. Until then they read 0, 0 and false. Note the spelling:
		/// Newheight uses a lowercase h, unlike NewWidth.
		/// </summary>
		public int NewWidth;
		public int Newheight;
		public bool NewSize;
		/// <summary>
		/// Starts at 0 until assigned, so 0 is the value any reader sees before a topic is set.
		/// </summary>
		public int m_HelpTopicID;
		/// <summary>
		/// A reference field with no initializer, so it is null until a picture is assigned. Any
		/// code that reads it must allow for no current picture.
		/// </summary>
		private FrmBild _currentPic;
		/// <summary>
		/// Null until created. The undo and redo toolbar buttons and menu entries declared further
		/// down are separate fields, so keeping them in step with this stack is up to the code that
		/// uses both.
		/// </summary>
		private UndoRedoStack _undoRedoStack;

		/// <summary>
		/// Entries for container commands (copy, delete, vertical and horizontal mirror). The new,
		/// resize and background-picture container entries are declared further down rather than in
		/// this group.
		/// </summary>
		private ToolStripMenuItem _ContainerCopyToolStripMenuItem;
		private ToolStripMenuItem _ContainerDeleteToolStripMenuItem;
		private ToolStripMenuItem _ContainerMirrorVerticalToolStripMenuItem;
		private ToolStripMenuItem _ContainerMirrorHorizontalToolStripMenuItem;
		private ToolStripMenuItem _FieldGenerellToolStripMenuItem;
		/// <summary>
		/// Field editing entries: new, cut, properties, delete, clipboard, burn-in, save as
		/// container, search, count, numbering and macros. Undo, redo, copy-direct, styles and
		/// selection entries for fields are declared separately further down.
		/// </summary>
		private ToolStripMenuItem _FieldNewToolStripMenuItem;
		private ToolStripMenuItem _FieldCutToolStripMenuItem;
		private ToolStripMenuItem _FieldPropertiesToolStripMenuItem;
		private ToolStripMenuItem _FieldDeleteToolStripMenuItem;
		private ToolStripMenuItem _FieldCopytoClipToolStripMenuItem;
		private ToolStripMenuItem _FieldPastefromClipboardToolStripMenuItem;
		private ToolStripMenuItem _FieldBurnInToolStripMenuItem;
		private ToolStripMenuItem _FieldSaveasContainerToolStripMenuItem;
		private ToolStripMenuItem _FieldSearchToolStripMenuItem;
		private ToolStripMenuItem _FieldCountToolStripMenuItem;
		private ToolStripMenuItem _FieldNumberingToolStripMenuItem;
		private ToolStripMenuItem _FieldMacroLoadToolStripMenuItem;
		private ToolStripMenuItem _FieldMacroSaveToolStripMenuItem;
		private ToolStripMenuItem _FieldMacroDeleteToolStripMenuItem;
		private ToolStripMenuItem _TextGenerellToolStripMenuItem;
		private ToolStripMenuItem _TextFieldToolStripMenuItem;
		private ToolStripMenuItem _TextInfoToolStripMenuItem;
		private ToolStripMenuItem _TextAlarmToolStripMenuItem;
		private ToolStripMenuItem _TextAuthToolStripMenuItem;
		/// <summary>
		/// Communication entries. The variable wizard, database connections and channel query
		/// entries are declared later with fully qualified types.
		/// </summary>
		private ToolStripMenuItem _CommunicationGenerellToolStripMenuItem;
		private ToolStripMenuItem _CommunicationChannelToolStripMenuItem;
		private ToolStripMenuItem _CommunicationVDFToolStripMenuItem;
		private ToolStripMenuItem _CommunicationPVQueryToolStripMenuItem;
		private ToolStripMenuItem _CommunicationPVMoveToolStripMenuItem;
		private ToolStripMenuItem _OptionGenerellToolStripMenuItem;
		private ToolStripMenuItem _OptionReceptToolStripMenuItem;
		private ToolStripMenuItem _OptionProtocollToolStripMenuItem;
		private ToolStripMenuItem _OptionMeldesystemToolStripMenuItem;
		private ToolStripMenuItem _OptionHTMLToolStripMenuItem;
		private ToolStripMenuItem _OptionScriptEditorToolStripMenuItem;
		private ToolStripMenuItem _OptionPrintFontsToolStripMenuItem;
		private ToolStripMenuItem _OptionEditorSettingsToolStripMenuItem;
		/// <summary>
		/// Appearance entries: zoom, the various bars, property and toolbox panes, and reset. The
		/// zoom levels are four separate items, so adding a level means adding a new field.
		/// </summary>
		private ToolStripMenuItem _AppearanceGenerellToolStripMenuItem;
		private ToolStripMenuItem _AppearanceZoomToolStripMenuItem;
		private ToolStripMenuItem _AppearanceZoom1xToolStripMenuItem;
		private ToolStripMenuItem _AppearanceZoom2xToolStripMenuItem;
		private ToolStripMenuItem _AppearanceZoom4xToolStripMenuItem;
		private ToolStripMenuItem _AppearanceZoom8xToolStripMenuItem;
		private ToolStripMenuItem _AppearanceSymbolBarToolStripMenuItem;
		private ToolStripMenuItem _AppearanceFieldBarToolStripMenuItem;
		private ToolStripMenuItem _AppearancePictureBarToolStripMenuItem;
		private ToolStripMenuItem _AppearanceFieldPropertiesToolStripMenuItem;
		private ToolStripMenuItem _AppearanceResetToolStripMenuItem;
		private ToolStripMenuItem _HelpGenerellToolStripMenuItem;
		private ToolStripMenuItem _HelpContentToolStripMenuItem;
		private ToolStripMenuItem _HelpWebsiteToolStripMenuItem;
		private ToolStripMenuItem _HelpEmailToolStripMenuItem;
		private ToolStripMenuItem _HelpAboutToolStripMenuItem;
		private ToolStripMenuItem _ProjectPrintToolStripMenuItem;
		private ToolStripMenuItem _TextOnlineToolStripMenuItem;
		private ToolStripMenuItem _AppearanceToolboxToolStripMenuItem;
		private ToolStripMenuItem _LayerGenerellToolStripMenuItem;
		/// <summary>
		/// Layer0 to Layer10, LayerAll and LayerAllOff use LanneTecToolStripMenuItem. Layer11 to
		/// Layer15 are declared as plain ToolStripMenuItem. Code that treats all layer entries
		/// alike through the LanneTecToolStripMenuItem type can only reach the first group without
		/// a cast.
		/// </summary>
		private LanneTecToolStripMenuItem _Layer1ToolStripMenuItem;
		private LanneTecToolStripMenuItem _Layer2ToolStripMenuItem;
		private LanneTecToolStripMenuItem _Layer3ToolStripMenuItem;
		private LanneTecToolStripMenuItem _Layer4ToolStripMenuItem;
		private LanneTecToolStripMenuItem _Layer5ToolStripMenuItem;
		private LanneTecToolStripMenuItem _Layer6ToolStripMenuItem;
		private LanneTecToolStripMenuItem _Layer7ToolStripMenuItem;
		private LanneTecToolStripMenuItem _Layer8ToolStripMenuItem;
		private LanneTecToolStripMenuItem _Layer9ToolStripMenuItem;
		private LanneTecToolStripMenuItem _Layer10ToolStripMenuItem;
		private LanneTecToolStripMenuItem _LayerAllToolStripMenuItem;
		private ToolStripMenuItem _SymbolManager_Aufruf_ToolStripMenuItem;
		/// <summary>
		/// The separator numbers here skip and appear out of sequence (22 before 21, 33 before 32,
		/// with 19 and 29 declared much later). Field order in a class does not decide where an
		/// item appears in a menu, so these numbers say nothing about position.
		/// </summary>
		private ToolStripSeparator _ToolStripSeparator17;
		private ToolStripSeparator _ToolStripSeparator18;
		private ToolStripSeparator _ToolStripSeparator20;
		private ToolStripSeparator _ToolStripSeparator22;
		private ToolStripSeparator _ToolStripSeparator21;
		private ToolStripSeparator _ToolStripSeparator23;
		private ToolStripSeparator _ToolStripSeparator24;
		private ToolStripMenuItem _FieldBurnInFullToolStripMenuItem;
		private ToolStripMenuItem _FieldBurnInBorderToolStripMenuItem;
		private ToolStripSeparator _ToolStripSeparator26;
		private ToolStripSeparator _ToolStripSeparator25;
		private ToolStripSeparator _ToolStripSeparator27;
		private ToolStripSeparator _ToolStripSeparator28;
		private ToolStripSeparator _ToolStripSeparator30;
		private ToolStripSeparator _ToolStripSeparator31;
		private ToolStripSeparator _ToolStripSeparator33;
		private ToolStripSeparator _ToolStripSeparator32;
		private ToolStripSeparator _ToolStripSeparator34;
		private ToolStripSeparator _ToolStripSeparator35;
		private ToolStripSeparator _ToolStripSeparator36;
		/// <summary>
		/// One menu entry per field type. The separators 37, 38 and 39 fall between subgroups of
		/// this list. More field types, such as line recorder, scale, database provider, system
		/// field, log view, charts and timeline, are declared further down.
		/// </summary>
		private ToolStripMenuItem _FieldtypedezimalToolStripMenuItem;
		private ToolStripMenuItem _FieldtypeschalterToolStripMenuItem;
		private ToolStripMenuItem _FieldtypetasterToolStripMenuItem;
		private ToolStripMenuItem _FieldtypebitschalterToolStripMenuItem;
		private ToolStripMenuItem _FieldtypemeldetextToolStripMenuItem;
		private ToolStripMenuItem _FieldtypeanalogbalkenToolStripMenuItem;
		private ToolStripMenuItem _FieldtypezeitToolStripMenuItem;
		private ToolStripMenuItem _FieldtypedatumToolStripMenuItem;
		private ToolStripMenuItem _FieldtypeasciistringToolStripMenuItem;
		private ToolStripMenuItem _FieldtypekreiszeigerToolStripMenuItem;
		private ToolStripSeparator _ToolStripSeparator37;
		private ToolStripMenuItem _FieldtypemenuToolStripMenuItem;
		/// <summary>
		/// This identifier and several others (löschen, Öffnen, Löschen, überwachung) contain
		/// non-ASCII letters. C# allows them, but the source file must keep an encoding that
		/// preserves them or the names will no longer match.
		/// </summary>
		private ToolStripMenuItem _FieldtypemenüschalterToolStripMenuItem;
		private ToolStripMenuItem _FieldtypeapplikationendeToolStripMenuItem;
		private ToolStripMenuItem _FieldtypeaufrufToolStripMenuItem;
		private ToolStripMenuItem _FieldtyperezeptToolStripMenuItem;
		private ToolStripMenuItem _FieldrezeptrezeptladenToolStripMenuItem;
		private ToolStripMenuItem _FieldrezeptrezeptspeichernToolStripMenuItem;
		private ToolStripMenuItem _FieldrezeptrezeptlöschenToolStripMenuItem;
		private ToolStripMenuItem _FieldtypereportsToolStripMenuItem;
		private ToolStripMenuItem _FieldreporttextToolStripMenuItem;
		private ToolStripMenuItem _FieldreportdbToolStripMenuItem;
		private ToolStripSeparator _ToolStripSeparator38;
		private ToolStripMenuItem _FieldtypeformfarbschalterToolStripMenuItem;
		private ToolStripMenuItem _FieldtypesymbolanimationToolStripMenuItem;
		private ToolStripMenuItem _FieldtypetabelleToolStripMenuItem;
		private ToolStripMenuItem _FieldtypelinienanimationToolStripMenuItem;
		private ToolStripMenuItem _FieldtypeproformatToolStripMenuItem;
		private ToolStripMenuItem _FieldtypebildformatToolStripMenuItem;
		private ToolStripMenuItem _FieldtypetastentransferToolStripMenuItem;
		private ToolStripMenuItem _FieldtypeprotokollblockToolStripMenuItem;
		private ToolStripMenuItem _FieldtypebezeichnungToolStripMenuItem;
		private ToolStripMenuItem _FieldtypemediaToolStripMenuItem;
		private ToolStripSeparator _ToolStripSeparator39;
		private ToolStripMenuItem _FieldtypemeldestatistikToolStripMenuItem;
		private ToolStripMenuItem _ProjectTestToolStripMenuItem;
		private ToolStripSeparator _ToolStripSeparator40;
		private ToolStripMenuItem _Appearance_ToolTipsToolStripMenuItem;
		private ToolStripMenuItem _FieldNumberingHorizontalToolStripMenuItem;
		private ToolStripMenuItem _FieldNumberingVertikalToolStripMenuItem;
		private ToolStripMenuItem _Container_NewToolStripMenuItem;
		private ToolStripMenuItem _Project_ChangePicSizeToolStripMenuItem;
		private ToolStripMenuItem _UpdateToolStripMenuItem;
		private ToolStripSeparator _ToolStripSeparator41;
		private ToolStripMenuItem _Appearance_Raster;
		private ToolStripMenuItem _Appearance_IntelliVDF;
		private ToolStripSeparator _ToolStripSeparator14;
		private ToolStripMenuItem _ContainerChangeSizeToolStripMenuItem;
		private ToolStripMenuItem _AppearanceRasterInactiveToolStripMenuItem;
		private ToolStripSeparator _ToolStripSeparator42;
		/// <summary>
		/// Raster spacing is offered as five separate items rather than one parameterized entry, so
		/// a new spacing needs its own field and its own wiring.
		/// </summary>
		private ToolStripMenuItem _RasterAbstand5ToolStripMenuItem;
		private ToolStripMenuItem _RasterAbstand10ToolStripMenuItem;
		private ToolStripMenuItem _RasterAbstand15ToolStripMenuItem;
		private ToolStripMenuItem _RasterAbstand20ToolStripMenuItem;
		private ToolStripMenuItem _RasterAbstand25ToolStripMenuItem;
		/// <summary>
		/// The layer properties entry shares the LanneTecToolStripMenuItem type with the numbered
		/// layers, not the plain type used by the other menus.
		/// </summary>
		private LanneTecToolStripMenuItem _LayereigenschaftenToolStripMenuItem;
		/// <summary>
		/// The status strip fields: Label1 to Label3 here, plus Label4, the time stamp label and
		/// the image size label declared later.
		/// </summary>
		private StatusStrip _Status;
		private ToolStripStatusLabel _Label1;
		private ToolStripStatusLabel _Label2;
		private ToolStripStatusLabel _Label3;
		/// <summary>
		/// The main toolbar and the main menu use the LanneTec derived strip types rather than the
		/// stock ToolStrip and MenuStrip.
		/// </summary>
		private LanneTecToolStrip _ToolStrip1;
		/// <summary>
		/// Toolbar buttons for project, picture, field, communication and editor commands. Several
		/// of them have matching menu entries declared above, and each button and its menu entry is
		/// a separate object.
		/// </summary>
		private ToolStripButton _Projekt_Neuanlegen;
		private ToolStripButton _Projekt_Öffnen;
		private ToolStripButton _Projekt_Speichern;
		private ToolStripSeparator _ToolStripSeparator8;
		private ToolStripButton _Projekt_Test;
		private ToolStripSeparator _ToolStripSeparator9;
		private ToolStripButton _Bild_Neu;
		private ToolStripButton _Bild_Editieren;
		private ToolStripButton _Bild_Liste;
		private ToolStripSeparator _ToolStripSeparator10;
		/// <summary>
		/// This is the only drop-down button among the toolbar fields, so it opens a list of items
		/// instead of acting on a single click like the ToolStripButton entries around it.
		/// </summary>
		private ToolStripDropDownButton _Feld_Neu;
		private ToolStripButton _Feld_Editieren;
		private ToolStripButton _Feld_kopieren;
		private ToolStripButton _Feld_Cut;
		private ToolStripButton _Feld_Paste;
		private ToolStripButton _Feld_Löschen;
		private ToolStripSeparator _ToolStripSeparator11;
		private ToolStripButton _Kommunikation_einstellen;
		private ToolStripButton _VDF_Bearbeiten;
		private ToolStripSeparator _ToolStripSeparator12;
		private ToolStripButton _HTML_Bearbeiten;
		private ToolStripButton _Rezeptur_Bearbeiten;
		private ToolStripButton _Protokollierung_bearbeiten;
		private ToolStripButton _Meldesystem_Bearbeiten;
		private ToolStripSeparator _ToolStripSeparator13;
		private ToolStripButton _ScriptEditor_Aufrufen;
		private ToolStripMenuItem _AppearanceRasterVisibleToolStripMenuItem;
		private ToolStripMenuItem _ProjectSendFilesToolStripMenuItem;
		private ToolStripStatusLabel _Label4;
		/// <summary>
		/// The docking host for the editor windows. It uses the LanneTec derived panel rather than
		/// the stock DockPanel from the WeifenLuo docking library imported above.
		/// </summary>
		private LanneTecDockPanel _dockPanel;
		private ToolStripMenuItem _PictureEditStdAppToolStripMenuItem;
		/// <summary>
		/// Layer0 and LayerAllOff are declared here, away from the other LanneTec layer entries
		/// above, but they share that type.
		/// </summary>
		private LanneTecToolStripMenuItem _Layer0ToolStripMenuItem;
		private LanneTecToolStripMenuItem _LayerAllOffToolStripMenuItem;
		private ToolStripSeparator _ToolStripSeparator43;
		private System.Windows.Forms.ToolStripSeparator _ToolStripSeparator19;
		private System.Windows.Forms.ToolStripMenuItem _ContainerEditBackGroundPictureStdAppToolStripMenuItem;
		private System.Windows.Forms.ToolStripSeparator _ToolStripSeparator44;
		private System.Windows.Forms.ToolStripMenuItem _PictureInsertContainerToolStripMenuItem;
		private System.Windows.Forms.ToolStripMenuItem _PictureRemoveContainerToolStripMenuItem;
		private System.Windows.Forms.ToolStripMenuItem _FieldCopyDirectToolStripMenuItem;
		private System.Windows.Forms.ToolStripMenuItem _Communication_VarWizardToolStrip;
		/// <summary>
		/// All four timers in this class (_tmrMemory, _Timer1, _Timer_Handle_überwachung, _Timer2)
		/// are System.Windows.Forms.Timer. Their Tick events run on the UI thread through the
		/// message loop. Handlers can therefore touch controls directly, but a slow handler stalls
		/// the window, and ticks only arrive while messages are being pumped.
		/// </summary>
		private System.Windows.Forms.Timer _tmrMemory;
		private System.Windows.Forms.ToolStripMenuItem _AppearanceFullScreenToolStripMenuItem;
		private System.Windows.Forms.ToolStripSeparator _ToolStripSeparator45;
		private System.Windows.Forms.ToolStripMenuItem _OptionFontReplacementToolStripMenuItem;
		private System.Windows.Forms.ToolStripMenuItem _ProjectGetFilesToolStripMenuItem;
		private System.Windows.Forms.ToolStripMenuItem _HelpOnlineSupportToolStripMenuItem;
		private System.Windows.Forms.ToolStripMenuItem _Layer11ToolStripMenuItem;
		private System.Windows.Forms.ToolStripMenuItem _Layer12ToolStripMenuItem;
		private System.Windows.Forms.ToolStripMenuItem _Layer13ToolStripMenuItem;
		private System.Windows.Forms.ToolStripMenuItem _Layer14ToolStripMenuItem;
		private System.Windows.Forms.ToolStripMenuItem _Layer15ToolStripMenuItem;
		private System.Windows.Forms.ToolStripStatusLabel _lblTimeStamp;
		private System.Windows.Forms.Timer _Timer1;
		private System.Windows.Forms.ToolStripMenuItem _FieldtypelinienschreiberToolStripMenuItem;
		private System.Windows.Forms.ToolStripMenuItem _FieldtypeskalaToolStripMenuItem;
		private System.Windows.Forms.ToolStripMenuItem _CommunicationDBConnections;
		private System.Windows.Forms.ToolStripMenuItem _FieldtypeDBProviderToolStripMenuItem;
		private System.Windows.Forms.ToolStripMenuItem _FieldtypesystemfeldToolStripMenuItem;
		private System.Windows.Forms.ToolStripMenuItem _FieldtypelogviewToolStripMenuItem;
		private System.Windows.Forms.ToolStripStatusLabel _lblImageSize;
		private System.Windows.Forms.ToolStripMenuItem _HelpForumToolStripMenuItem;
		/// <summary>
		/// Undo and redo exist both as toolbar buttons here and as menu entries just below.
		/// Enabling one pair does not enable the other on its own.
		/// </summary>
		private System.Windows.Forms.ToolStripButton _mnuUndo;
		private System.Windows.Forms.ToolStripButton _mnuRedo;
		private System.Windows.Forms.ToolStripSeparator _ToolStripSeparator46;
		private System.Windows.Forms.ToolStripMenuItem _FieldRedoToolStripMenuItem;
		private System.Windows.Forms.ToolStripMenuItem _FieldUndoToolStripMenuItem;
		private System.Windows.Forms.ToolStripSeparator _ToolStripSeparator47;
		private System.Windows.Forms.ToolStripMenuItem _RefreshFieldsInPictureZORDER_ToolStripMenuItem2;
		private System.Windows.Forms.ToolStripMenuItem _TextReportToolStripMenuItem;
		private System.Windows.Forms.ToolStripMenuItem _TextLWHeadersToolStripMenuItem;
		private System.Windows.Forms.ToolStripMenuItem _PictureGesturesToolStripMenuItem;
		private System.Windows.Forms.ToolStripSeparator _ToolStripSeparator29;
		private System.Windows.Forms.ToolStripMenuItem _ToolStripMenuItem2;
		private System.Windows.Forms.ToolStripMenuItem _FieldStylesToolStripMenuItem;
		private System.Windows.Forms.ToolStripSeparator _ToolStripSeparator48;
		/// <summary>
		/// A toolbar button for the symbol manager, separate from the symbol manager menu entry
		/// declared earlier.
		/// </summary>
		private System.Windows.Forms.ToolStripButton _SymbolManager_Aufrufen_ToolStripButton;
		private System.Windows.Forms.ToolStripButton _FB_Editor_ToolStripButton;
		private System.Windows.Forms.ToolStripMenuItem _HelpSysInfoToolStripMenuItem;
		private System.Windows.Forms.ToolStripMenuItem _FBToolStripMenuItem;
		private System.Windows.Forms.ToolStripMenuItem _FielddiagramsToolStripMenuItem;
		/// <summary>
		/// This name differs from _FieldtypechartToolStripMenuItem only by letter case and the
		/// trailing 1. C# is case-sensitive, so they are two distinct items, and they are easy to
		/// confuse when editing.
		/// </summary>
		private System.Windows.Forms.ToolStripMenuItem _FieldtypeChartToolStripMenuItem1;
		private System.Windows.Forms.ToolStripMenuItem _FieldtypeliniendiagrammToolStripMenuItem;
		private System.Windows.Forms.ToolStripMenuItem _FieldtypeTimelineToolStripMenuItem;
		private System.Windows.Forms.ToolStripMenuItem _Project_PathopenToolStripMenuItem;
		private System.Windows.Forms.ToolStripMenuItem _ExportProjectSanddeleteToolStripMenuItem;
		private System.Windows.Forms.ToolStripMenuItem _AppearanceTreeviewToolStripMenuItem;
		private System.Windows.Forms.ToolStripSeparator _ToolStripSeparator49;
		private System.Windows.Forms.ToolStripMenuItem _FrmFeldtexteVerschiebenToolStripMenuItem;
		/// <summary>
		/// The trailing 1 makes this a second, distinct item with the same base name as the one
		/// above, not an alias for it.
		/// </summary>
		private System.Windows.Forms.ToolStripMenuItem _FrmFeldtexteVerschiebenToolStripMenuItem1;
		/// <summary>
		/// This timer's name contains a non-ASCII letter, so searches for it must use the exact
		/// spelling.
		/// </summary>
		private System.Windows.Forms.Timer _Timer_Handle_überwachung;
		private System.Windows.Forms.ToolStripMenuItem _PictureNavigationToolStripMenuItem;
		private System.Windows.Forms.ToolStripMenuItem _field_SelectAll;
		private System.Windows.Forms.ToolStripMenuItem _field_InvertSelection;
		private System.Windows.Forms.ToolStripSeparator _ToolStripSeparator50;
		private System.Windows.Forms.ToolStripMenuItem _FrmWhitelistToolStripMenuItem;
		private System.Windows.Forms.ToolStripMenuItem _FrmFieldMoveDuplicateToolStripMenuItem;
		private System.Windows.Forms.Timer _Timer2;
		private System.Windows.Forms.ToolStripMenuItem _CommunicationChannelQueryToolStripMenuItem;
		private System.Windows.Forms.ToolStripMenuItem _FieldtypechartToolStripMenuItem;
		/// <summary>
		/// A System.ComponentModel.Container disposes the components added to it when it is itself
		/// disposed. It is null until created.
		/// </summary>
		private System.ComponentModel.IContainer components;
		private System.Windows.Forms.OpenFileDialog _OpenFileDialog1;
		/// <summary>
		/// This list is null until created, so it must be instantiated before any add or lookup.
		/// </summary>
		private List<IDockContent> m_DockWindowList;
		/// <summary>
		/// This int starts at 0 and nothing here ties it to the size of m_DockWindowList. If it is
		/// used as a position in that list, the count must be checked first.
		/// </summary>
		private int m_DockWindowIndex;
		/// <summary>
		/// These XML reader settings are null until assigned, so code that passes them on must
		/// create them first.
		/// </summary>
		private System.Xml.XmlReaderSettings Mysettings;
	}
}
