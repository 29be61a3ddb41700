// Enumerations of the editor that its files use and no file declares; members from their callers,
// values as the runtime (087) has them where it declares the same enumeration.
namespace ValvoTra
{
	/// <summary>
	/// Numbered 0 to 10 without gaps. From 2 to 7 the slider members come in AutoHide and
	/// AlwaysVisible pairs per shape (Rectangle, Triangle, Square), and the three _ONLY variants
	/// follow at 8 to 10.
	/// </summary>
	public enum InputMethod
	{
		NoInput = 0,
		Dialog = 1,
		Slider_Rectangle_AutoHide = 2,
		Slider_Rectangle_AlwaysVisible = 3,
		Slider_Triangle_AutoHide = 4,
		Slider_Triangle_AlwaysVisible = 5,
		Slider_Square_AutoHide = 6,
		Slider_Square_AlwaysVisible = 7,
		Slider_Rectangle_ONLY = 8,
		Slider_Triangle_ONLY = 9,
		Slider_Square_ONLY = 10
	}

	public enum UndoRedoType
	{
		ViewPropertiesChanged = 0,
		FieldsDeleted = 1,
		ImageChanged = 2,
		TreeviewChanged = 3,
		VBlibraryChanged = 4,
		PropertyValueChanged = 5,
		NewFieldsInserted = 6,
		FieldTypeChanged = 7,
		FieldComplete = 8
	}

	public enum OffsetMode
	{
		free = 0,
		zeroOnly = 1
	}

	/// <summary>
	/// Numbering does not follow the bit width: BitCount16 and BitCount32 are 1 and 2, but
	/// BitCount64 is 6, after all the other modes.
	/// </summary>
	public enum BitCountMode
	{
		PV_Only = 0,
		BitCount16 = 1,
		BitCount32 = 2,
		WordSelection = 3,
		ZeroAndOneOnly = 4,
		ZeroOr16Only = 5,
		BitCount64 = 6
	}

	public enum AdressTyp
	{
		Hauptadresse = 0,
		Nebenadresse = 1,
		Statusadresse = 2
	}

	/// <summary>
	/// Hex is 0, so a ZahlenSystem value that was never set means hexadecimal, not decimal.
	/// </summary>
	public enum ZahlenSystem
	{
		ZahlenSystem_Hex = 0,
		ZahlenSystem_Dez = 1,
		ZahlenSystem_Bin = 2
	}

	/// <summary>
	/// Word is 6, after String, not next to Byte, Int and DInt.
	/// </summary>
	public enum VorgabeTyp
	{
		VorgabeTyp_Bool = 0,
		VorgabeTyp_Byte = 1,
		VorgabeTyp_Int = 2,
		VorgabeTyp_DInt = 3,
		VorgabeTyp_Real = 4,
		VorgabeTyp_String = 5,
		VorgabeTyp_Word = 6
	}

	public enum MakroDialogMode
	{
		LoadMakro = 0,
		DeleteMakro = 1
	}

	/// <summary>
	/// SymbolAndNumericValue (3) equals Symbol (1) and NumericValue (2) combined bitwise, though
	/// the enum carries no Flags attribute.
	/// </summary>
	public enum LineWriterBehaviour
	{
		None = 0,
		Symbol = 1,
		NumericValue = 2,
		SymbolAndNumericValue = 3
	}

	public enum FieldShape
	{
		Rectangle = 0
	}

	public enum SpecialSelectionMode
	{
		None = 0,
		Meldesystem = 1
	}

	public enum EditingMode
	{
		Picture = 0,
		Container = 1
	}

	/// <summary>
	/// Same member names as LinienDiagramOrientation, but each pair has swapped numbers:
	/// Horizontal_LeftToRight is 0 here and 1 there, and Vertical_TopDown is 2 here and 3 there.
	/// Casting a value from one enum to the other by number reverses its direction.
	/// </summary>
	public enum DiagramOrientation
	{
		Horizontal_LeftToRight = 0,
		Horizontal_RightToLeft = 1,
		Vertical_TopDown = 2,
		Vertical_BottomUp = 3
	}

	public enum DBMS
	{
		Firebird = 0,
		Microsoft_SQL_Server = 1,
		MySQL = 2,
		ODBC = 3
	}

	/// <summary>
	/// toOldFeldDaten stores this mode of a system field as one byte in EinFeld, fills TextVote
	/// differently for Meldeliste (10), and writes FüNull only for FeldGruppierung (14). All values
	/// 0 to 19 fit in a byte.
	/// </summary>
	public enum Systemfeld_Modus
	{
		DateTime = 0,
		CALROZOInfo = 1,
		VKKInfo = 2,
		Hardcopy = 3,
		Meldesystem = 4,
		Benutzerverwaltung = 5,
		CleanScreen = 6,
		PVMonitor = 7,
		Bildname = 8,
		Analoguhr = 9,
		Meldeliste = 10,
		ScriptUpdate = 11,
		TextUpdate = 12,
		WhitelistUpdate = 13,
		FeldGruppierung = 14,
		FeldGruppierungRahmen = 15,
		BenutzerAbmelden = 16,
		VDFUpdate = 17,
		FBUpdate = 18,
		ProtUpdate = 19
	}

	public enum StyleDialogMode
	{
		loadStyle = 0,
		saveStyle = 1
	}

	public enum SkalaTextAlign
	{
		LeftTop = 0,
		Center = 1,
		RightBottom = 2
	}

	public enum SkalaPosition
	{
		Right = 0,
		Left = 1,
		Bottom = 2,
		Top = 3
	}

	/// <summary>
	/// Middle is 0 and Positionable 5; the four edges sit between them in the order left, top,
	/// right, bottom.
	/// </summary>
	public enum MenuPosition
	{
		Middle = 0,
		Left = 1,
		Top = 2,
		Right = 3,
		Bottom = 4,
		Positionable = 5
	}

	public enum MenuMode
	{
		FullMenu = 0,
		CompactMenu = 1
	}

	public enum LogViewMode
	{
		SysLOG = 0,
		NotificationLOG = 1
	}

	/// <summary>
	/// None (2) sits between the two Excel members (0 and 1) and the two CSV members (3 and 4), and
	/// the import/export order flips: Excel lists export first, CSV import first.
	/// </summary>
	public enum ImExDialogMode
	{
		ExportVDFExcel = 0,
		ImportVDFExcel = 1,
		None = 2,
		ImportVDFCSV = 3,
		ExportVDFCSV = 4
	}

	public enum GWModus
	{
		Indicate = 0,
		Fill = 1,
		Gradient = 2
	}

	public enum FileStatus
	{
		OK = 0,
		Corrupt = 1
	}

	public enum DialogMode
	{
		SaveProjectAs = 0,
		ImportFB = 1,
		SelectStartProject = 2,
		ExportProjectsAndDelete = 3,
		ExportProject = 4,
		DeleteProject = 5,
		OpenProject = 6,
		CopyPicOrContainer = 7,
		ImportVDFGroup = 8,
		ImportProject = 9
	}

	public enum DBReportView
	{
		Diagram = 0,
		Table = 1
	}

	/// <summary>
	/// The line-writer case of toOldFeldDaten compares its Mode with VDF (3), replaces Formel with
	/// DatenTypAnzeige in that mode, and stores the mode as the first byte of TextVote 6.
	/// </summary>
	public enum DBReportMode
	{
		ByDate = 0,
		ByName = 1,
		Database = 2,
		VDF = 3
	}

	public enum DBProviderMode
	{
		Query = 0,
		AcceptChanges = 1,
		DiscardChanges = 2,
		NewRecord = 3,
		DeleteRecord = 4,
		FirstRecord = 5,
		PreviousRecord = 6,
		NextRecord = 7,
		LastRecord = 8
	}

	public enum ColorPaletteAction
	{
		Import = 0,
		Export = 1
	}

	public enum ByteOrder
	{
		ByteOrder_LowHigh = 0,
		ByteOrder_HighLow = 1
	}

	public enum TransmissionStatus
	{
		TransmissionStatus_OK = 0,
		TransmissionStatus_Failed = 1,
		TransmissionStatus_Warning = 2,
		TransmissionStatus_Info = 3
	}

	public enum TextTypen
	{
		FeldTexte = 0,
		InfoTexte = 1,
		MeldeTexte = 2
	}

	public enum StringMatch
	{
		Anywhere = 0,
		StringMiddle = 1,
		StringEnd = 2,
		StringStart = 3
	}

	/// <summary>
	/// DiagramOrientation with each direction pair swapped; here Horizontal_RightToLeft is the
	/// default value 0.
	/// </summary>
	public enum LinienDiagramOrientation
	{
		Horizontal_RightToLeft = 0,
		Horizontal_LeftToRight = 1,
		Vertical_BottomUp = 2,
		Vertical_TopDown = 3
	}

	/// <summary>
	/// Shares member names with InputMethod but not its numbers: NoInput is 1 here and 0 there,
	/// Dialog 2 here and 1 there.
	/// </summary>
	public enum InputMethodTimeLine
	{
		Slider_with_icon = 0,
		NoInput = 1,
		Dialog = 2,
		Slider_without_icon = 3
	}

	public enum ImageImportMode
	{
		AdjustSelection = 0,
		FitImageToSelectionKeepAspectRatioY = 1,
		FitImageToSelectionKeepAspectRatioX = 2,
		FitImageToSelection = 3
	}

	public enum GridAlignMode
	{
		Horizontal_Only = 0,
		Horizontal_Vertical = 1,
		Vertical_Only = 2
	}

	/// <summary>
	/// NotSorted is 2, so the default value 0 means horizontal sorting, not no sorting.
	/// </summary>
	public enum FieldSortMode
	{
		Horizontal = 0,
		Vertical = 1,
		NotSorted = 2
	}

	public enum DeleteMode
	{
		Picture = 0,
		Symbols = 1,
		Project = 2,
		Container = 3,
		Field = 4
	}

	/// <summary>
	/// Metallic_0 is 6, after Metallic_1 to Metallic_4 and Glass, so the Metallic numbers are not
	/// contiguous.
	/// </summary>
	public enum FieldEffect
	{
		None = 0,
		Metallic_1 = 1,
		Metallic_2 = 2,
		Metallic_3 = 3,
		Metallic_4 = 4,
		Glass = 5,
		Metallic_0 = 6,
		Emboss = 7,
		combined = 8,
		BallColors = 9,
		Fire = 10,
		up = 11
	}

	/// <summary>
	/// Values have gaps (15, 18 and 32 have no member) and are not declared in ascending order:
	/// DBReportPro (34) and LogView (38) come after members with higher numbers. A loop over 0 to
	/// 40 meets numbers with no member.
	/// </summary>
	public enum Feldtypen
	{
		FormFarbSchalter = 0,
		Schalter = 1,
		BitSchalter = 2,
		Dezimal = 3,
		Analog_Balken = 4,
		MeldeText = 5,
		Menü = 6,
		Aufruf = 7,
		Applikation_Ende = 8,
		TextReport = 9,
		Rezept_Speichern = 10,
		Rezept_Laden = 11,
		Rezept_Löschen = 12,
		Zeit = 13,
		Datum = 14,
		Ascii = 16,
		Linien_Animation = 17,
		Taster = 19,
		ProFormat = 20,
		Linien_Diagramm = 21,
		Symbol_animation = 22,
		BildFormat = 23,
		Tastentransfer = 24,
		DBReport = 25,
		ProtokollBlock = 26,
		KreisZeiger = 27,
		Meldestatistik = 28,
		Tabelle = 29,
		Bezeichnung = 30,
		MenüSchalter = 31,
		MediaFeld = 33,
		Skala = 35,
		DBDataProvider = 36,
		Systemfeld = 37,
		DBReportPro = 34,
		Chart = 39,
		TimeLine = 40,
		LogView = 38
	}

	public enum CALROZO_Version
	{
		CALROZO_DotNet = 0,
		CALROZO_DotNetCompact = 1,
		CALROZO_DotNetPlus = 2,
		CALROZO_Embedded = 3,
		CALROZO_DotNetCompactPlus = 4,
		CALROZO_DotNetPro = 5,
		CALROZO_DotNet_Light = 6,
		CALROZO_DotNet_Server = 7,
		CALROZO_DotNet_Embedded_C = 8,
		CALROZO_NG_DN2 = 9
	}

	/// <summary>
	/// Numbers differ from CALROZO_Version for the same edition names: DotNetPro is 0 here and 5
	/// there, DotNetCompact 4 here and 1 there, so the two cannot be converted by casting.
	/// </summary>
	public enum eCALROZOVersion
	{
		DotNetPro = 0,
		DotNet = 1,
		DotNetCompactPlus = 2,
		DotNetServer = 3,
		DotNetCompact = 4
	}
	// Farbindizes der Feld-Farbwahl (Hintergrund, zweiter Hintergrund, Schrift, zweite Schrift).
	public enum ColorPropriety
	{
		BackColor = 0,
		BackColor2 = 1,
		FontColor = 2,
		FontColor2 = 3
	}

	// Auslöser eines Funktionsbausteins, wie der FB-Editor sie nummeriert.
	public enum FBTrigger
	{
		/// <summary>
		/// The values are sparse (2, 36, 37); numbers between them have no member here.
		/// </summary>
		PV_1 = 2,
		PV_0_1 = 36,
		PV_1_0 = 37
	}

	public enum Chart_Type
	{
		Kreis = 0,
		Balken = 1,
		Punktewolke = 2,
		Punkte_und_Linien = 3,
		Linienzug = 4
	}

	/// <summary>
	/// The only member is 1, so the default value 0 matches no named member.
	/// </summary>
	public enum VDFEDITORMODE
	{
		VE_NORMAL = 1
	}

	// Die Schaltflächen einer DataGridViewImageButtonCell (ClickedObj).
	public static class DataGridViewImageButtonCellClickedObj
	{
		public const int ClearButton = 0;
		public const int SelectButton = 1;
	}

	// Editionen der Laufzeit, unter den Namen des HTML-Dialogs.
	public static class CALROZOVersion
	{
		/// <summary>
		/// Each constant is a CALROZO_Version member under a shorter name: Pro equals
		/// CALROZO_DotNetPro (5), Light 6, Server 7 and Compact 1.
		/// </summary>
		public const CALROZO_Version Pro = CALROZO_Version.CALROZO_DotNetPro;
		public const CALROZO_Version Light = CALROZO_Version.CALROZO_DotNet_Light;
		public const CALROZO_Version Server = CALROZO_Version.CALROZO_DotNet_Server;
		public const CALROZO_Version Compact = CALROZO_Version.CALROZO_DotNetCompact;
	}

	// Passwortverwaltung des Projekts (0 = keine).
	public static class PasswortVerwaltungMode
	{
		public const byte PasswortVerwaltung_deaktiviert = 0;
	}

	public static class VisuPasswortVerwaltung
	{
		public const byte Keine = 0;
	}

	public static class ValvoTra_MarkerMode
	{
		public const int Simple = 0;
	}

	public static class ValvoTra_RubberBandMode
	{
		public const int ScreenColor = 0;
	}

	public static class GlobalDefinitions
	{
		// VariablenTyp einer PV (wie die Typliste des Drucks: 2 BYTE, 3 INTEGER, 4 DINT, 5 REAL, 7 WORD, 8 ARRAY OF INTEGER).
		public static class Variable_Type
		{
			public const byte ANALOG_BYTE = 2;
			public const byte ANALOG_INT = 3;
			public const byte ANALOG_DINT = 4;
			public const byte ANALOG_FLOAT = 5;
			public const byte ANALOG_WORD = 7;
			public const byte ANALOG_COUNT = 8;
		}
	}
}

namespace ValvoTra.UserSettings
{
	// Plätze der Feldvorlagen in GlobalFile.fieldDefaults.
	public enum NewFieldDefault
	{
		MeldeText = 4,
		Statistik = 19
	}
}


namespace ValvoTra.LanneTecPaint
{
	/// <summary>
	/// Values 0 to 22 without gaps. Similar names are distinct values: RectangleSelect is 9 but
	/// SelectRectangle 13, FreeHandSelect 10 but SelectFreehand 14.
	/// </summary>
	public enum PaintItem
	{
		Polygon = 0,
		Text = 1,
		Rectangle = 2,
		Ellipse = 3,
		Bucket = 4,
		ReplaceColor = 5,
		Pipette = 6,
		Rubber = 7,
		ImageImport = 8,
		RectangleSelect = 9,
		FreeHandSelect = 10,
		Pen = 11,
		Line = 12,
		SelectRectangle = 13,
		SelectFreehand = 14,
		Circle = 15,
		MoveSelection = 16,
		CloseWindow0 = 17,
		RotateSelection = 18,
		Image = 19,
		Picture = 20,
		SelectionTool = 21,
		Move = 22
	}

	public enum PaintMode
	{
		BorderOnly = 0,
		BorderWithFilling = 1,
		FullFill = 2
	}

	public enum ControlAlignment
	{
		Horizontal = 0,
		Vertical = 1
	}

	public enum LineCapMode
	{
		Edged = 0,
		Rounded = 1
	}

	/// <summary>
	/// None, Horizontal and Vertical have the same numbers (0, 1, 2) as in FieldGradient of
	/// ValvoTra.Darstellung; the two diagonal modes exist only here.
	/// </summary>
	public enum ColorGradient
	{
		None = 0,
		Horizontal = 1,
		Vertical = 2,
		DiagonalForward = 3,
		DiagonalBackward = 4
	}
}

// Darstellung der Schalter-Stile (FieldStyle, Feld_Schalter_V9, frmDarstellungV9).
namespace ValvoTra.Darstellung
{
	public enum FieldGradient
	{
		None = 0,
		Horizontal = 1,
		Vertical = 2
	}

	public enum FieldImageLayout
	{
		None = 0,
		Stretch = 1,
		Center = 2
	}

	public enum TextImageAlignment
	{
		Left = 0,
		Center = 1,
		Right = 2
	}

	public enum TextImageRelation
	{
		Overlay = 0,
		ImageBeforeText = 1,
		ImageAfterText = 2,
		UserDefined = 3
	}
}
