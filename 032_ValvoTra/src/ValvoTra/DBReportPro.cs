/*
 * Defines the designer-side field for a database report display, derived from Feld. Its properties
 * are grouped for a custom property grid and hold five PV addresses: a main one, a minimum and
 * maximum value, and a lower and upper limit. Each address comes with info, picture-offset,
 * array-index and array-offset rows, and the field also carries display and behaviour settings.
 * Each of the five address setters validates the new address against a PVRestrictions built for
 * this field before storing it, and most setters mark the project as changed through
 * GlobalFile.SetChangeFlag. OnPaint reads the same fields to draw a fixed preview with
 * orientation, limit zones and sample curves, and setViewSettings copies a subset of the view
 * fields from another DBReportPro.
 */
using System;
using System.Collections.Generic;
using System.Text;
using System.Drawing;
using System.Drawing.Design;
using System.Drawing.Drawing2D;
using System.Windows.Forms;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using ValvoTra.CustomPropertyGrid;
using BrowsableAttribute = System.ComponentModel.BrowsableAttribute;
using EditorAttribute = System.ComponentModel.EditorAttribute;
using TypeConverterAttribute = System.ComponentModel.TypeConverterAttribute;
using ExpandableObjectConverter = System.ComponentModel.ExpandableObjectConverter;

namespace ValvoTra
{
    public partial class DBReportPro : Feld
	{
		private byte pr_Segment;

		private DBReportView pr_view;

		private DBReportMode pr_mode;

		private string pr_ProtokollDirectory;

		private string pr_dbName;

		private bool pr_transparent;

		private bool pr_Mode3D;

		private bool pr_autoUpdate;

		private bool pr_antialiasing;

		private bool pr_showGrid;

		/// <summary>
		/// Height is the spacing of the horizontal grid lines, counted from the vertical middle,
		/// and Width is the spacing of the vertical ones; a value of 0 switches off that direction
		/// in OnPaint.
		/// </summary>
		private Size pr_gridSize;

		/// <summary>
		/// Chooses the rotation OnPaint applies: 0, 180, 90 or 270 degrees for the four
		/// orientations.
		/// </summary>
		private DiagramOrientation pr_Orientation;

		private int pr_maxValuesVisible;

		/// <summary>
		/// An alpha below 255 here, or in either limit colour, can make the control background
		/// transparent in OnPaint.
		/// </summary>
		private CustomColor pr_backColor;

		private CustomColor pr_axisColor;

		private CustomColor pr_minGWColor;

		private CustomColor pr_maxGWcolor;

		private LineWriterBehaviour pr_lwb;

		private MenuPosition pr_menuPosition;

		private DBReportSkalen pr_scales;

		/// <summary>
		/// Main address, null until one is assigned; the info, array-index and array-offset getters
		/// then fall back to an empty string, 0 or false.
		/// </summary>
		private PVADR pr_Adresse;

		/// <summary>
		/// The four secondary addresses are validated as AdressTyp.Nebenadresse. OnPaint treats the
		/// two limit addresses as configured only when they are non-null and have a BitAnzahl above
		/// zero.
		/// </summary>
		private PVADR pr_MinWertAdresse;

		private PVADR pr_MaxWertAdresse;

		private PVADR pr_MinGWAdresse;

		private PVADR pr_MaxGWAdresse;

		private string pr_dateFormatString;

		private int pr_settingsAuthorization;

		private int pr_viewAuthorization;

		/// <summary>
		/// Indicate draws dashed marker lines for the limits; Fill and Gradient shade limit zones
		/// behind the curves instead.
		/// </summary>
		private GWModus pr_gwModus;

		private string pr_DBConnection;

		private int pr_DatenTyp;

		private string pr_IniFile;

		[customDescription("*Adresse_desc")]
		[customCategory("*DBReport_Hauptadresse")]
		[DisplayName("*Adresse")]
		[PropertyOrder(1)]
		public PVADR Adresse
		{
			get
			{
				return this.pr_Adresse;
			}
			set
			{
				// The address is accepted only if it passes validation as a main address;
				// otherwise the assignment is dropped silently and no change is flagged.
				if (value.isValid(new PVRestrictions(this, AdressTyp.Hauptadresse)))
				{
					// Carries the array index of the previous address over to the new one, so the
					// index chosen earlier survives a change of address.
					if (this.pr_Adresse != null)
					{
						value.ArrayIndex = this.pr_Adresse.ArrayIndex;
					}
					this.pr_Adresse = value;
					GlobalFile.SetChangeFlag(true);
				}
			}
		}

		[TypeConverter(typeof(PVNameConverter))]
		[customDescription("*AdressInfo_desc")]
		[customCategory("*DBReport_Hauptadresse")]
		[DisplayName("*GlbName")]
		[Editor(typeof(AdressInfoEditor), typeof(UITypeEditor))]
		[PropertyOrder(2)]
		public string AdressInfo
		{
			get
			{
				if (this.pr_Adresse != null)
				{
					return this.pr_Adresse.getInfo;
				}
				return string.Empty;
			}
		}

		[customCategory("*DBReport_Hauptadresse")]
		[TypeConverter(typeof(BooleanConverter))]
		[customDescription("*Bild_Offset_verwenden_desc")]
		[DisplayName("*Bild_Offset_verwenden")]
		[PropertyOrder(3)]
		public bool Hauptadresse_Bild_Offset_verwenden
		{
			get
			{
				// The picture-offset flag is kept in slot 0 of this field's indexer; slots 1 to 4
				// serve the min value, max value, min limit and max limit addresses in that order.
				return checked(this[0]);
			}
			set
			{
				this[0] = value;
				GlobalFile.SetChangeFlag(true);
				// Requires pr_Adresse to be assigned, because the flag is copied onto the address
				// object directly after the indexer slot and the change flag have been written.
				this.pr_Adresse.BildOffset_Verwenden = value;
			}
		}

		[customCategory("*DBReport_Hauptadresse")]
		[customDescription("*ArrayItem_desc")]
		[DisplayName("*ArrayItem")]
		[PropertyOrder(4)]
		public int Hauptadresse_ArrayIndex
		{
			get
			{
				if (this.pr_Adresse != null)
				{
					return checked(this.pr_Adresse.ArrayIndex);
				}
				return 0;
			}
			set
			{
				// Range handling and storing of the index are left to SetArrayGrenzen, which
				// receives both the address field and the requested value by reference.
				this.SetArrayGrenzen(ref this.pr_Adresse, ref value);
			}
		}

		[DisplayName("*Array_Offset_verwenden")]
		[customDescription("*Array_Offset_verwenden_desc")]
		[customCategory("*DBReport_Hauptadresse")]
		[PropertyOrder(5)]
		[TypeConverter(typeof(BooleanConverter))]
		public bool Hauptadresse_ArrayIndexOffset_Verwenden
		{
			get
			{
				if (this.pr_Adresse != null)
				{
					return this.pr_Adresse.ArrayIndexOffset_Verwenden;
				}
				return false;
			}
			set
			{
				// While no address is set, the value is ignored and no change is flagged.
				if (this.pr_Adresse != null)
				{
					this.pr_Adresse.ArrayIndexOffset_Verwenden = value;
					GlobalFile.SetChangeFlag(true);
				}
			}
		}

		[TypeConverter(typeof(PVNameConverter))]
		[Editor(typeof(AdressInfoEditor), typeof(UITypeEditor))]
		[customDescription("*AdressInfoMin_desc")]
		[PropertyOrder(4)]
		[DisplayName("*GlbName")]
		[customCategory("*AdressInfoMin")]
		public string AdressInfoMin
		{
			get
			{
				if (this.pr_MinWertAdresse != null)
				{
					return this.pr_MinWertAdresse.getInfo;
				}
				return string.Empty;
			}
		}

		[TypeConverter(typeof(PVNameConverter))]
		[Editor(typeof(AdressInfoEditor), typeof(UITypeEditor))]
		[customCategory("*AdressInfoMax")]
		[PropertyOrder(6)]
		[customDescription("*AdressInfoMax_desc")]
		[DisplayName("*GlbName")]
		public string AdressInfoMax
		{
			get
			{
				if (this.pr_MaxWertAdresse != null)
				{
					return this.pr_MaxWertAdresse.getInfo;
				}
				return string.Empty;
			}
		}

		[customDescription("*MinAdresse_desc")]
		[DisplayName("*Adresse")]
		[PropertyOrder(3)]
		[customCategory("*AdressInfoMin")]
		public PVADR MinWertAdresse
		{
			get
			{
				return this.pr_MinWertAdresse;
			}
			set
			{
				// Validated as a secondary address (Nebenadresse), unlike the main address; an
				// invalid value leaves the current one in place.
				if (value.isValid(new PVRestrictions(this, AdressTyp.Nebenadresse)))
				{
					if (this.pr_MinWertAdresse != null)
					{
						value.ArrayIndex = this.pr_MinWertAdresse.ArrayIndex;
					}
					this.pr_MinWertAdresse = value;
					GlobalFile.SetChangeFlag(true);
				}
			}
		}

		[TypeConverter(typeof(BooleanConverter))]
		[customDescription("*Bild_Offset_verwenden_desc")]
		[DisplayName("*Bild_Offset_verwenden")]
		[PropertyOrder(5)]
		[customCategory("*AdressInfoMin")]
		public bool MinWertAdresse_Bild_Offset_verwenden
		{
			get
			{
				return checked(this[1]);
			}
			set
			{
				this[1] = value;
				GlobalFile.SetChangeFlag(true);
				// Needs pr_MinWertAdresse to be set, since the flag is copied onto it without a
				// null check, after slot 1 and the change flag are already written.
				this.pr_MinWertAdresse.BildOffset_Verwenden = value;
			}
		}

		[PropertyOrder(6)]
		[customDescription("*ArrayItem_desc")]
		[DisplayName("*ArrayItem")]
		[customCategory("*AdressInfoMin")]
		public int MinWertAdresse_ArrayIndex
		{
			get
			{
				if (this.pr_MinWertAdresse != null)
				{
					return checked(this.pr_MinWertAdresse.ArrayIndex);
				}
				return 0;
			}
			set
			{
				// SetArrayGrenzen receives the min value address and the value by reference.
				this.SetArrayGrenzen(ref this.pr_MinWertAdresse, ref value);
			}
		}

		[DisplayName("*Array_Offset_verwenden")]
		[TypeConverter(typeof(BooleanConverter))]
		[customCategory("*AdressInfoMin")]
		[customDescription("*Array_Offset_verwenden_desc")]
		[PropertyOrder(7)]
		public bool MinWertAdresse_ArrayIndexOffset_Verwenden
		{
			get
			{
				if (this.pr_MinWertAdresse != null)
				{
					return this.pr_MinWertAdresse.ArrayIndexOffset_Verwenden;
				}
				return false;
			}
			set
			{
				if (this.pr_MinWertAdresse != null)
				{
					this.pr_MinWertAdresse.ArrayIndexOffset_Verwenden = value;
					GlobalFile.SetChangeFlag(true);
				}
			}
		}

		[PropertyOrder(5)]
		[customCategory("*AdressInfoMax")]
		[DisplayName("*Adresse")]
		[customDescription("*MaxAdresse_desc")]
		public PVADR MaxWertAdresse
		{
			get
			{
				return this.pr_MaxWertAdresse;
			}
			set
			{
				if (value.isValid(new PVRestrictions(this, AdressTyp.Nebenadresse)))
				{
					if (this.pr_MaxWertAdresse != null)
					{
						value.ArrayIndex = this.pr_MaxWertAdresse.ArrayIndex;
					}
					this.pr_MaxWertAdresse = value;
					GlobalFile.SetChangeFlag(true);
				}
			}
		}

		[customDescription("*Bild_Offset_verwenden_desc")]
		[TypeConverter(typeof(BooleanConverter))]
		[DisplayName("*Bild_Offset_verwenden")]
		[customCategory("*AdressInfoMax")]
		[PropertyOrder(7)]
		public bool MaxWertAdresse_Bild_Offset_verwenden
		{
			get
			{
				return checked(this[2]);
			}
			set
			{
				this[2] = value;
				GlobalFile.SetChangeFlag(true);
				// Needs pr_MaxWertAdresse to be set; slot 2 and the change flag are written first.
				this.pr_MaxWertAdresse.BildOffset_Verwenden = value;
			}
		}

		[DisplayName("*ArrayItem")]
		[customCategory("*AdressInfoMax")]
		[customDescription("*ArrayItem_desc")]
		[PropertyOrder(8)]
		public int MaxWertAdresse_ArrayIndex
		{
			get
			{
				if (this.pr_MaxWertAdresse != null)
				{
					return checked(this.pr_MaxWertAdresse.ArrayIndex);
				}
				return 0;
			}
			set
			{
				this.SetArrayGrenzen(ref this.pr_MaxWertAdresse, ref value);
			}
		}

		[customDescription("*Array_Offset_verwenden_desc")]
		[DisplayName("*Array_Offset_verwenden")]
		[TypeConverter(typeof(BooleanConverter))]
		[customCategory("*AdressInfoMax")]
		[PropertyOrder(9)]
		public bool MaxWertAdresse_ArrayIndexOffset_Verwenden
		{
			get
			{
				if (this.pr_MaxWertAdresse != null)
				{
					return this.pr_MaxWertAdresse.ArrayIndexOffset_Verwenden;
				}
				return false;
			}
			set
			{
				if (this.pr_MaxWertAdresse != null)
				{
					this.pr_MaxWertAdresse.ArrayIndexOffset_Verwenden = value;
					GlobalFile.SetChangeFlag(true);
				}
			}
		}

		[PropertyOrder(7)]
		[DisplayName("*Adresse")]
		[customDescription("*MinGrenzwertAdresse_desc")]
		[customCategory("*AdressInfoMinGW")]
		public PVADR MinGWAdresse
		{
			get
			{
				return this.pr_MinGWAdresse;
			}
			set
			{
				if (value.isValid(new PVRestrictions(this, AdressTyp.Nebenadresse)))
				{
					if (this.pr_MinGWAdresse != null)
					{
						value.ArrayIndex = this.pr_MinGWAdresse.ArrayIndex;
					}
					this.pr_MinGWAdresse = value;
					GlobalFile.SetChangeFlag(true);
				}
			}
		}

		[TypeConverter(typeof(BooleanConverter))]
		[PropertyOrder(9)]
		[customDescription("*Bild_Offset_verwenden_desc")]
		[DisplayName("*Bild_Offset_verwenden")]
		[customCategory("*AdressInfoMinGW")]
		public bool MinGWAdresse_Bild_Offset_verwenden
		{
			get
			{
				return checked(this[3]);
			}
			set
			{
				this[3] = value;
				GlobalFile.SetChangeFlag(true);
				// Needs pr_MinGWAdresse to be set; slot 3 and the change flag are written first.
				this.pr_MinGWAdresse.BildOffset_Verwenden = value;
			}
		}

		[DisplayName("*ArrayItem")]
		[customCategory("*AdressInfoMinGW")]
		[customDescription("*ArrayItem_desc")]
		[PropertyOrder(10)]
		public int MinGWAdresse_ArrayIndex
		{
			get
			{
				if (this.pr_MinGWAdresse != null)
				{
					return checked(this.pr_MinGWAdresse.ArrayIndex);
				}
				return 0;
			}
			set
			{
				this.SetArrayGrenzen(ref this.pr_MinGWAdresse, ref value);
			}
		}

		[DisplayName("*Array_Offset_verwenden")]
		[TypeConverter(typeof(BooleanConverter))]
		[PropertyOrder(11)]
		[customCategory("*AdressInfoMinGW")]
		[customDescription("*Array_Offset_verwenden_desc")]
		public bool MinGWAdresse_ArrayIndexOffset_Verwenden
		{
			get
			{
				if (this.pr_MinGWAdresse != null)
				{
					return this.pr_MinGWAdresse.ArrayIndexOffset_Verwenden;
				}
				return false;
			}
			set
			{
				if (this.pr_MinGWAdresse != null)
				{
					this.pr_MinGWAdresse.ArrayIndexOffset_Verwenden = value;
					GlobalFile.SetChangeFlag(true);
				}
			}
		}

		[customDescription("*MaxGrenzwertAdressse_desc")]
		[DisplayName("*Adresse")]
		[PropertyOrder(9)]
		[customCategory("*AdressInfoMaxGW")]
		public PVADR MaxGWAdresse
		{
			get
			{
				return this.pr_MaxGWAdresse;
			}
			set
			{
				if (value.isValid(new PVRestrictions(this, AdressTyp.Nebenadresse)))
				{
					if (this.pr_MaxGWAdresse != null)
					{
						value.ArrayIndex = this.pr_MaxGWAdresse.ArrayIndex;
					}
					this.pr_MaxGWAdresse = value;
					GlobalFile.SetChangeFlag(true);
				}
			}
		}

		[TypeConverter(typeof(BooleanConverter))]
		[DisplayName("*Bild_Offset_verwenden")]
		[customCategory("*AdressInfoMaxGW")]
		[PropertyOrder(11)]
		[customDescription("*Bild_Offset_verwenden_desc")]
		public bool MaxGWAdresse_Bild_Offset_verwenden
		{
			get
			{
				return checked(this[4]);
			}
			set
			{
				this[4] = value;
				GlobalFile.SetChangeFlag(true);
				// Needs pr_MaxGWAdresse to be set; slot 4 and the change flag are written first.
				this.pr_MaxGWAdresse.BildOffset_Verwenden = value;
			}
		}

		[customCategory("*AdressInfoMaxGW")]
		[customDescription("*ArrayItem_desc")]
		[PropertyOrder(12)]
		[DisplayName("*ArrayItem")]
		public int MaxGWAdresse_ArrayIndex
		{
			get
			{
				if (this.pr_MaxGWAdresse != null)
				{
					return checked(this.pr_MaxGWAdresse.ArrayIndex);
				}
				return 0;
			}
			set
			{
				this.SetArrayGrenzen(ref this.pr_MaxGWAdresse, ref value);
			}
		}

		[customDescription("*Array_Offset_verwenden_desc")]
		[DisplayName("*Array_Offset_verwenden")]
		[PropertyOrder(13)]
		[customCategory("*AdressInfoMaxGW")]
		[TypeConverter(typeof(BooleanConverter))]
		public bool MaxGWAdresse_ArrayIndexOffset_Verwenden
		{
			get
			{
				if (this.pr_MaxGWAdresse != null)
				{
					return this.pr_MaxGWAdresse.ArrayIndexOffset_Verwenden;
				}
				return false;
			}
			set
			{
				if (this.pr_MaxGWAdresse != null)
				{
					this.pr_MaxGWAdresse.ArrayIndexOffset_Verwenden = value;
					GlobalFile.SetChangeFlag(true);
				}
			}
		}

		[Editor(typeof(AdressInfoEditor), typeof(UITypeEditor))]
		[TypeConverter(typeof(PVNameConverter))]
		[DisplayName("*GlbName")]
		[customCategory("*AdressInfoMinGW")]
		[customDescription("*AdressInfoMinGW_desc")]
		[PropertyOrder(8)]
		public string AdressInfoMinGW
		{
			get
			{
				if (this.pr_MinGWAdresse != null)
				{
					return this.pr_MinGWAdresse.getInfo;
				}
				return string.Empty;
			}
		}

		[PropertyOrder(10)]
		[customDescription("*AdressInfoMaxGW_desc")]
		[TypeConverter(typeof(PVNameConverter))]
		[Editor(typeof(AdressInfoEditor), typeof(UITypeEditor))]
		[DisplayName("*GlbName")]
		[customCategory("*AdressInfoMaxGW")]
		public string AdressInfoMaxGW
		{
			get
			{
				if (this.pr_MaxGWAdresse != null)
				{
					return this.pr_MaxGWAdresse.getInfo;
				}
				return string.Empty;
			}
		}

		[DisplayName("*DBReport_DateFormatString")]
		[customDescription("*DBReport_DateFormatString_desc")]
		[customCategory("*Verhalten")]
		[PropertyOrder(33)]
		public string DateFormatString
		{
			get
			{
				return this.pr_dateFormatString;
			}
			set
			{
				// Operators.CompareString treats null like an empty string, so switching between
				// the two does not flag a change.
				if (Operators.CompareString(value, this.pr_dateFormatString, false) != 0)
				{
					this.pr_dateFormatString = value;
					GlobalFile.SetChangeFlag(true);
				}
			}
		}

		/// <summary>
		/// Hidden from the grid and passed straight through to the base field.
		/// </summary>
		[Browsable(false)]
		public override FieldEffect Effect
		{
			get
			{
				return base.Effect;
			}
			set
			{
				base.Effect = value;
			}
		}

		[Editor(typeof(LineWriter_INI_Editor), typeof(UITypeEditor))]
		[DisplayName("*frmChannels_INIFile")]
		[customDescription("*frmChannels_INIFile")]
		[PropertyOrder(33)]
		[customCategory("*Verhalten")]
		public string IniFile
		{
			get
			{
				return this.pr_IniFile;
			}
			set
			{
				// Unlike most setters here, this one flags a change even when the same path is
				// assigned again.
				this.pr_IniFile = value;
				GlobalFile.SetChangeFlag(true);
			}
		}

		[customDescription("*DBReport_Scales_desc")]
		[customCategory("*Verhalten")]
		[DisplayName("*DBReport_Scales")]
		[PropertyOrder(32)]
		[TypeConverter(typeof(ExpandableObjectConverter))]
		public DBReportSkalen Scales
		{
			get
			{
				return this.pr_scales;
			}
			set
			{
				this.pr_scales = value;
				GlobalFile.SetChangeFlag(true);
			}
		}

		[customDescription("*DBReport_MenuPosition_desc")]
		[DisplayName("*DBReport_MenuPosition")]
		[customCategory("*Verhalten")]
		[TypeConverter(typeof(DBReportMenuPositionConverter))]
		[PropertyOrder(31)]
		public MenuPosition MenuPosition
		{
			get
			{
				return this.pr_menuPosition;
			}
			set
			{
				if (value != this.pr_menuPosition)
				{
					this.pr_menuPosition = value;
					GlobalFile.SetChangeFlag(true);
				}
			}
		}

		[PropertyOrder(26)]
		[customDescription("*DBReport_Segment_desc")]
		[TypeConverter(typeof(DBReportSegmentConverter))]
		[DisplayName("*DBReport_Segment")]
		[customCategory("*Verhalten")]
		public byte Segment
		{
			get
			{
				return this.pr_Segment;
			}
			set
			{
				if (value != this.pr_Segment)
				{
					this.pr_Segment = value;
					GlobalFile.SetChangeFlag(true);
				}
			}
		}

		[PropertyOrder(8)]
		[DisplayName("*Auto_Size")]
		[customDescription("*Auto_Size_desc")]
		[customCategory("*Darstellung")]
		[TypeConverter(typeof(BooleanConverter))]
		public override bool Auto_Size
		{
			get
			{
				return this.pr_Autosize;
			}
			set
			{
				// Writes the inherited pr_Autosize without setting the change flag.
				this.pr_Autosize = value;
			}
		}

		[DisplayName("*DBReport_View")]
		[customDescription("*DBReport_View_desc")]
		[PropertyOrder(18)]
		[customCategory("*Darstellung")]
		[TypeConverter(typeof(DBReportViewConverter))]
		public DBReportView View
		{
			get
			{
				return this.pr_view;
			}
			set
			{
				if (this.pr_view != value)
				{
					this.pr_view = value;
					GlobalFile.SetChangeFlag(true);
				}
			}
		}

		[PropertyOrder(19)]
		[DisplayName("*DBReport_ShowCurrentValue")]
		[customDescription("*DBReport_ShowCurrentValue_desc")]
		[TypeConverter(typeof(SkalaShowCurrentConverter))]
		[customCategory("*Darstellung")]
		public LineWriterBehaviour LineWriterBehaviour
		{
			get
			{
				return this.pr_lwb;
			}
			set
			{
				if (value != this.pr_lwb)
				{
					this.pr_lwb = value;
					GlobalFile.SetChangeFlag(true);
				}
			}
		}

		[DisplayName("*DBReport_Mode")]
		[PropertyOrder(28)]
		[TypeConverter(typeof(DBReportModeConverter))]
		[customDescription("*DBReport_Mode_desc")]
		[customCategory("*Verhalten")]
		public DBReportMode Mode
		{
			get
			{
				return this.pr_mode;
			}
			set
			{
				if (value != this.pr_mode)
				{
					this.pr_mode = value;
					GlobalFile.SetChangeFlag(true);
				}
			}
		}

		[DisplayName("*DBReport_DBName")]
		[customCategory("*Verhalten")]
		[customDescription("*DBReport_DBName_desc")]
		[PropertyOrder(25)]
		public string DBName
		{
			get
			{
				return this.pr_dbName;
			}
			set
			{
				if (Operators.CompareString(value, this.pr_dbName, false) != 0)
				{
					this.pr_dbName = value;
					GlobalFile.SetChangeFlag(true);
				}
			}
		}

		[DisplayName("*DBReport_Orientation")]
		[customCategory("*Verhalten")]
		[PropertyOrder(30)]
		[customDescription("*DBReport_Orientation_desc")]
		[TypeConverter(typeof(DBReportOrientationConverter))]
		public DiagramOrientation Orientation
		{
			get
			{
				return this.pr_Orientation;
			}
			set
			{
				if (value != this.pr_Orientation)
				{
					this.pr_Orientation = value;
					GlobalFile.SetChangeFlag(true);
				}
			}
		}

		[customCategory("*Darstellung")]
		[DisplayName("*DBReport_MaxValues")]
		[PropertyOrder(20)]
		[customDescription("*DBReport_MaxValues_desc")]
		public int MaxValuesVisible
		{
			get
			{
				return this.pr_maxValuesVisible;
			}
			set
			{
				if (value != this.pr_maxValuesVisible)
				{
					this.pr_maxValuesVisible = value;
					GlobalFile.SetChangeFlag(true);
				}
			}
		}

		[PropertyOrder(23)]
		[customCategory("*Darstellung")]
		[DisplayName("*3DRahmen")]
		[CustomPropertyGrid.customDescription("*3DRahmen_desc")]
		[TypeConverter(typeof(BooleanConverter))]
		public bool Mode3D
		{
			get
			{
				return this.pr_Mode3D;
			}
			set
			{
				if (value != this.pr_Mode3D)
				{
					this.pr_Mode3D = value;
					GlobalFile.SetChangeFlag(true);
				}
			}
		}

		[customDescription("*DBReport_AutoRefresh_desc")]
		[TypeConverter(typeof(BooleanConverter))]
		[DisplayName("*DBReport_AutoRefresh")]
		[PropertyOrder(27)]
		[customCategory("*Verhalten")]
		public bool AutoUpdate
		{
			get
			{
				return this.pr_autoUpdate;
			}
			set
			{
				if (value != this.pr_autoUpdate)
				{
					this.pr_autoUpdate = value;
					GlobalFile.SetChangeFlag(true);
				}
			}
		}

        [PropertyOrder(19)]
        [customCategory("*Darstellung")]
        [TypeConverter(typeof(BooleanConverter))]
        [customDescription("*DBReport_Antialiasing_desc")]
		[DisplayName("*DBReport_Antialiasing")]
		public bool AntiAliasing
		{
			get
			{
				return this.pr_antialiasing;
			}
			set
			{
				if (value != this.pr_antialiasing)
				{
					this.pr_antialiasing = value;
					GlobalFile.SetChangeFlag(true);
				}
			}
		}

		[DisplayName("*DBReport_ShowGrid")]
		[customCategory("*Darstellung")]
        [customDescription("*DBReport_ShowGrid_desc")]
        [PropertyOrder(21)]
		[TypeConverter(typeof(BooleanConverter))]
		public bool ShowGrid
		{
			get
			{
				return this.pr_showGrid;
			}
			set
			{
				if (value != this.pr_showGrid)
				{
					this.pr_showGrid = value;
					GlobalFile.SetChangeFlag(true);
				}
			}
		}
        [customCategory("*Darstellung")]
        [DisplayName("*DBReport_GridSize")]
		[PropertyOrder(22)]
		[customDescription("*DBReport_GridSize_desc")]
		public Size GridSize
		{
			get
			{
				return this.pr_gridSize;
			}
			set
			{
				if (value != this.pr_gridSize)
				{
					this.pr_gridSize = value;
					GlobalFile.SetChangeFlag(true);
				}
			}
		}

        [customDescription("*BackColor_desc")]
        [Editor(typeof(CustomColorSelector), typeof(UITypeEditor))]
        [customCategory("*Darstellung")]
        [PropertyOrder(10)]
        [TypeConverter(typeof(CustomColorConverter))]
        [DisplayName("*BackColor")]
        public CustomColor BackGroundColor
		{
			get
			{
				return this.pr_backColor;
			}
			set
			{
				this.pr_backColor = value;
				GlobalFile.SetChangeFlag(true);
			}
		}

		[DisplayName("*DBReport_AxisColor")]
		[customCategory("*Darstellung")]
		[TypeConverter(typeof(CustomColorConverter))]
		[customDescription("*DBReport_AxisColor_desc")]
		[PropertyOrder(11)]
		[Editor(typeof(CustomColorSelector), typeof(UITypeEditor))]
		public CustomColor AxisColor
		{
			get
			{
				return this.pr_axisColor;
			}
			set
			{
				if (value != this.pr_axisColor)
				{
					this.pr_axisColor = value;
					GlobalFile.SetChangeFlag(true);
				}
			}
		}

		[PropertyOrder(12)]
		[DisplayName("*DBReport_MinGWColor")]
		[TypeConverter(typeof(CustomColorConverter))]
		[Editor(typeof(CustomColorSelector), typeof(UITypeEditor))]
		[customCategory("*Darstellung")]
		[customDescription("*DBReport_MinGWColor_desc")]
		public CustomColor MinGWColor
		{
			get
			{
				return this.pr_minGWColor;
			}
			set
			{
				if (value != this.pr_minGWColor)
				{
					this.pr_minGWColor = value;
					GlobalFile.SetChangeFlag(true);
				}
			}
		}

		[customDescription("*DBReport_MaxGWColor_desc")]
		[Editor(typeof(CustomColorSelector), typeof(UITypeEditor))]
		[customCategory("*Darstellung")]
		[DisplayName("*DBReport_MaxGWColor")]
		[TypeConverter(typeof(CustomColorConverter))]
		[PropertyOrder(13)]
		public CustomColor MaxGWColor
		{
			get
			{
				return this.pr_maxGWcolor;
			}
			set
			{
				if (value != this.pr_maxGWcolor)
				{
					this.pr_maxGWcolor = value;
					GlobalFile.SetChangeFlag(true);
				}
			}
		}

		[TypeConverter(typeof(GWModusConverter))]
		[PropertyOrder(14)]
		[customDescription("*DBReport_GWModus_desc")]
		[DisplayName("*DBReport_GWModus")]
		[customCategory("*Darstellung")]
		public GWModus GWModus
		{
			get
			{
				return this.pr_gwModus;
			}
			set
			{
				if (value != this.pr_gwModus)
				{
					this.pr_gwModus = value;
					GlobalFile.SetChangeFlag(true);
				}
			}
		}

		[Browsable(false)]
		public List<Font> Sprache
		{
			get
			{
				// Font list kept out of the grid; the visible Fonts row stands in for it.
				return this.pr_Sprache;
			}
			set
			{
				this.pr_Sprache = value;
				GlobalFile.SetChangeFlag(true);
			}
		}

		[customDescription("*Font_desc")]
		[Editor(typeof(FontSelector), typeof(UITypeEditor))]
		[customCategory("*Darstellung")]
		[PropertyOrder(16)]
		[DisplayName("*Font")]
		public string Fonts
		{
			get
			{
				// A fixed placeholder so the grid shows a row with an editor button; the value
				// itself carries no data, and editing goes through the FontSelector editor.
				return "...";
			}
		}

		[customDescription("*DBReport_settingsAuthorization_desc")]
		[TypeConverter(typeof(PasswortConverter))]
		[PropertyOrder(9)]
		[DisplayName("*DBReport_settingsAuthorization")]
		[customCategory("*Verhalten")]
		public int SettingsAuthorization
		{
			get
			{
				return this.pr_settingsAuthorization;
			}
			set
			{
				if (value != this.pr_settingsAuthorization)
				{
					this.pr_settingsAuthorization = value;
					GlobalFile.SetChangeFlag(true);
				}
			}
		}

		[DisplayName("*DBReport_viewAuthorization")]
		[customDescription("*DBReport_viewAuthorization_desc")]
		[customCategory("*Verhalten")]
		[PropertyOrder(10)]
		[TypeConverter(typeof(PasswortConverter))]
		public int ViewAuthorization
		{
			get
			{
				return this.pr_viewAuthorization;
			}
			set
			{
				if (value != this.pr_viewAuthorization)
				{
					this.pr_viewAuthorization = value;
					GlobalFile.SetChangeFlag(true);
				}
			}
		}

		[customCategory("*Verhalten")]
		[PropertyOrder(29)]
		[DisplayName("*DBReport_DBConnection")]
		[customDescription("*DBReport_DBConnection_desc")]
		[TypeConverter(typeof(DBReportDBConnectionConverter))]
		public string DBConnection
		{
			get
			{
				return this.pr_DBConnection;
			}
			set
			{
				if (Operators.CompareString(value, this.pr_DBConnection, false) != 0)
				{
					this.pr_DBConnection = value;
					GlobalFile.SetChangeFlag(true);
				}
			}
		}

		[TypeConverter(typeof(DatenTypAuswahlConverter))]
		[DisplayName("*DatenTypAnzeige")]
		[customCategory("*Verhalten")]
		[Browsable(false)]
		[PropertyOrder(30)]
		[customDescription("*DatenTypAnzeige_desc")]
		public int DatenTypAnzeige
		{
			get
			{
				return this.pr_DatenTyp;
			}
			set
			{
				// Hidden from the grid, but it still flags a change on every assignment.
				this.pr_DatenTyp = value;
				GlobalFile.SetChangeFlag(true);
			}
		}

		public override string ToString()
		{
			// Shows the localized name for this field type instead of the class name.
			return GlobalFile.Language.GetString("*field_type_linienschreiber");
		}

		protected override void OnPaint(PaintEventArgs pe)
		{
			// Checked arithmetic makes any integer overflow throw, and the outer catch then
			// reports it in a message box.
			checked
			{
				// Every GDI+ object starts as null, so the finally block disposes only those
				// actually created before an exception.
				int diagramWidth = 0;
				int diagramHeight = 0;
				SolidBrush backBrush = null;
				Pen axisPen = null;
				Pen curvePen = null;
				Pen borderLight = null;
				Pen borderDark = null;
				Pen borderLightLight = null;
				Pen borderDarkDark = null;
				Pen limitPen = null;
				SolidBrush minGWBrush = null;
				SolidBrush maxGWBrush = null;
				try
				{
					// A limit counts as configured only when its address exists and has a positive
					// bit count; both flags drive the background shading and the limit markers.
					bool hasMinGW = this.pr_MinGWAdresse != null && this.pr_MinGWAdresse.BitAnzahl > 0;
					bool hasMaxGW = this.pr_MaxGWAdresse != null && this.pr_MaxGWAdresse.BitAnzahl > 0;
					// Any non-opaque background or limit colour gives a transparent control
					// background, but only for the two listed CALROZO versions; everything else
					// gets an opaque grey of 192,192,192.
					if ((this.pr_backColor.A != 255 || this.pr_minGWColor.A != 255 || this.pr_maxGWcolor.A != 255)
						&& (GlobalFile.glbProject.CALROZOVersion == CALROZO_Version.CALROZO_DotNetCompactPlus || GlobalFile.glbProject.CALROZOVersion == CALROZO_Version.CALROZO_DotNetPro))
					{
						base.BackColor = Color.Transparent;
					}
					else
					{
						base.BackColor = Color.FromArgb(255, 192, 192, 192);
					}
					// The rotation happens about the control centre: move the origin to the
					// centre, rotate, then move back by half the diagram size. A 200x100 control
					// drawn Vertical_TopDown gets diagram size 100x200, origin (100,50), a
					// rotation of 90 degrees and a shift of (-50,-100), so the rotated 100x200
					// area covers the control exactly.
					pe.Graphics.TranslateTransform((float)((double)base.Width / 2.0), (float)((double)base.Height / 2.0));
					// Vertical orientations swap width and height, so all later drawing can be
					// written as if it ran left to right. An orientation value not listed leaves
					// both sizes at 0.
					switch (this.pr_Orientation)
					{
					case DiagramOrientation.Horizontal_LeftToRight:
						diagramWidth = base.Width;
						diagramHeight = base.Height;
						break;
					case DiagramOrientation.Horizontal_RightToLeft:
						pe.Graphics.RotateTransform(180f);
						diagramWidth = base.Width;
						diagramHeight = base.Height;
						break;
					case DiagramOrientation.Vertical_TopDown:
						pe.Graphics.RotateTransform(90f);
						diagramWidth = base.Height;
						diagramHeight = base.Width;
						break;
					case DiagramOrientation.Vertical_BottomUp:
						pe.Graphics.RotateTransform(270f);
						diagramWidth = base.Height;
						diagramHeight = base.Width;
						break;
					}
					pe.Graphics.TranslateTransform((float)((double)(-diagramWidth) / 2.0), (float)((double)(-diagramHeight) / 2.0));
					Rectangle rect = new Rectangle(0, 0, diagramWidth, diagramHeight);
					// In 3D mode the plot area shrinks by 2 pixels on every side, leaving room for
					// the bevel drawn at the end.
					if (this.pr_Mode3D)
					{
						rect.X += 2;
						rect.Y += 2;
						rect.Width -= 4;
						rect.Height -= 4;
					}
					backBrush = new SolidBrush(this.pr_backColor.ToColor(false));
					// With Indicate, or with no limits, the whole plot area is filled. With both
					// limits, the middle third is filled (for a height of 90: y 30, height 30),
					// except in Gradient mode, where the two gradient halves cover everything.
					// With one limit, the half away from its zone is filled. These fills use the
					// diagram size and ignore the 3D inset.
					if (this.pr_gwModus == GWModus.Indicate)
					{
						pe.Graphics.FillRectangle(backBrush, rect);
					}
					else if (!hasMinGW && !hasMaxGW)
					{
						pe.Graphics.FillRectangle(backBrush, rect);
					}
					else if (hasMinGW && hasMaxGW)
					{
						if (this.pr_gwModus != GWModus.Gradient)
						{
							Rectangle middleRect = new Rectangle(0, (int)Math.Round((double)diagramHeight / 3.0), diagramWidth, (int)Math.Round((double)diagramHeight / 3.0));
							pe.Graphics.FillRectangle(backBrush, middleRect);
						}
					}
					else if (hasMinGW)
					{
						Rectangle upperRect = new Rectangle(0, 0, diagramWidth, (int)Math.Round((double)diagramHeight / 2.0));
						pe.Graphics.FillRectangle(backBrush, upperRect);
					}
					else if (hasMaxGW)
					{
						Rectangle lowerRect = new Rectangle(0, (int)Math.Round((double)diagramHeight / 2.0), diagramWidth, (int)Math.Round((double)diagramHeight / 2.0));
						pe.Graphics.FillRectangle(backBrush, lowerRect);
					}
					axisPen = new Pen(this.pr_axisColor.ToColor(false), 0f);
					// Horizontal grid lines start at the vertical middle. They go upward in
					// grid-height steps while they stay at or below rect.Y, then downward from one
					// step below the middle. With a rect height of 100 and a grid height of 20,
					// lines fall at 50, 30 and 10, then at 70 and 90. The check for a height above
					// 0 keeps the loops from running forever.
					if (this.pr_showGrid && this.pr_gridSize.Height > 0)
					{
						int middle = (int)Math.Round((double)rect.Height / 2.0);
						int stepUp = -this.pr_gridSize.Height;
						for (int y = middle; y >= rect.Y; y += stepUp)
						{
							pe.Graphics.DrawLine(axisPen, rect.X, y, rect.Width, y);
						}
						int stepDown = this.pr_gridSize.Height;
						for (int y = middle + this.GridSize.Height; y <= rect.Height; y += stepDown)
						{
							pe.Graphics.DrawLine(axisPen, rect.X, y, rect.Width, y);
						}
					}
					else
					{
						// Without a horizontal grid, only the centre axis line is drawn.
						pe.Graphics.DrawLine(axisPen, 0, (int)Math.Round((double)rect.Height / 2.0), rect.Width, (int)Math.Round((double)rect.Height / 2.0));
					}
					// Vertical lines start one grid width from the left and continue while x stays
					// within rect.Right; with a width of 0 they are skipped.
					if (this.pr_showGrid && this.pr_gridSize.Width > 0)
					{
						int stepRight = this.pr_gridSize.Width;
						for (int x = this.pr_gridSize.Width; x <= rect.Right; x += stepRight)
						{
							pe.Graphics.DrawLine(axisPen, x, rect.Y, x, rect.Height);
						}
					}
					// Fill mode shades the outer thirds: the max limit gets the top third and the
					// min limit the bottom third, so a height of 90 gives y 0 to 30 and y 60 to
					// 90. Gradient mode uses the two halves instead.
					if (this.pr_gwModus != GWModus.Indicate)
					{
						try
						{
							if (hasMinGW)
							{
								minGWBrush = new SolidBrush(this.pr_minGWColor.ToColor(false));
								if (this.pr_gwModus == GWModus.Fill)
								{
									int top = (int)Math.Round((double)diagramHeight / 3.0 * 2.0);
									Rectangle minRect = new Rectangle(0, top, diagramWidth, diagramHeight - top);
									pe.Graphics.FillRectangle(minGWBrush, minRect);
								}
								else if (this.pr_gwModus == GWModus.Gradient)
								{
									int top = (int)Math.Round((double)diagramHeight / 2.0);
									Rectangle minRect = new Rectangle(0, top, diagramWidth, diagramHeight - top);
									// The minimum half is passed with the limit colour first and
									// the background second; the maximum half below gets the
									// reverse order.
									this.Gradient(pe.Graphics, minRect.X, minRect.Y, minRect.Width, minRect.Height, this.pr_minGWColor.ToColor(false), this.pr_backColor.ToColor(false), 0);
								}
							}
							if (hasMaxGW)
							{
								maxGWBrush = new SolidBrush(this.pr_maxGWcolor.ToColor(false));
								if (this.pr_gwModus == GWModus.Fill)
								{
									int bottom = (int)Math.Round((double)diagramHeight / 3.0);
									Rectangle maxRect = new Rectangle(0, 0, diagramWidth, bottom);
									pe.Graphics.FillRectangle(maxGWBrush, maxRect);
								}
								else if (this.pr_gwModus == GWModus.Gradient)
								{
									int bottom = (int)Math.Round((double)diagramHeight / 2.0);
									Rectangle maxRect = new Rectangle(0, 0, diagramWidth, bottom);
									this.Gradient(pe.Graphics, maxRect.X, maxRect.Y, maxRect.Width, maxRect.Height, this.pr_backColor.ToColor(false), this.pr_maxGWcolor.ToColor(false), 0);
								}
							}
						}
						catch (Exception ex)
						{
							// Errors while shading limit zones are recorded and cleared, so the
							// curves, markers and bevel are still drawn.
							ProjectData.SetProjectError(ex);
							ProjectData.ClearProjectError();
						}
					}
					// Smoothing is switched on only for the sample curves and reset right after
					// them, so grid, marker and bevel lines use the default mode.
					if (this.pr_antialiasing)
					{
						pe.Graphics.SmoothingMode = SmoothingMode.AntiAlias;
					}
					curvePen = new Pen(Color.Red);
					// The three curves are fixed sample shapes, not data. Their ten points sit at
					// tenths of the width, and the last one is pinned to the full width. For a
					// 200x100 area, stepX is 20, quarter 25, half 50 and threeQuarters 75. The red
					// curve runs near the top quarter (its first y is Math.Round(12.5) = 12 by
					// round-to-even), the yellow one around the middle and the green one around
					// three quarters.
					int stepX = (int)Math.Round((double)rect.Width / 10.0);
					int quarter = (int)Math.Round((double)rect.Height / 4.0);
					int threeQuarters = quarter * 3;
					int half = (int)Math.Round((double)rect.Height / 2.0);
					Point[] curvePoints = new Point[10]
					{
						new Point(0, (int)Math.Round((double)quarter * 0.5)),
						new Point(stepX, (int)Math.Round((double)quarter * 0.25)),
						new Point(stepX * 2, quarter),
						new Point(stepX * 3, (int)Math.Round((double)quarter * 1.5)),
						new Point(stepX * 4, (int)Math.Round((double)quarter * 1.25)),
						new Point(stepX * 5, (int)Math.Round((double)quarter * 0.8)),
						new Point(stepX * 6, (int)Math.Round((double)quarter * 0.75)),
						new Point(stepX * 7, (int)Math.Round((double)quarter * 1.1)),
						new Point(stepX * 8, (int)Math.Round((double)quarter * 1.25)),
						new Point(rect.Width, quarter)
					};
					pe.Graphics.DrawLines(curvePen, curvePoints);
					// The same point array is reused and only the Y values are rewritten, so all
					// three curves share their X positions.
					curvePoints[0].Y = half;
					curvePoints[1].Y = (int)Math.Round((double)half + (double)quarter * 0.15);
					curvePoints[2].Y = half;
					curvePoints[3].Y = (int)Math.Round((double)half - (double)quarter * 0.25);
					curvePoints[4].Y = (int)Math.Round((double)half + (double)quarter * 0.4);
					curvePoints[5].Y = (int)Math.Round((double)half + (double)quarter * 0.4);
					curvePoints[6].Y = (int)Math.Round((double)half - (double)quarter * 0.9);
					curvePoints[7].Y = (int)Math.Round((double)half - (double)quarter * 0.5);
					curvePoints[8].Y = (int)Math.Round((double)half - (double)quarter * 0.3);
					curvePoints[9].Y = half;
					// Stock pens from Pens are shared objects that must not be disposed, which is
					// why they are not tracked for the finally block.
					pe.Graphics.DrawLines(Pens.Yellow, curvePoints);
					curvePoints[0].Y = (int)Math.Round((double)threeQuarters + (double)quarter * 0.15);
					curvePoints[1].Y = (int)Math.Round((double)threeQuarters - (double)quarter * 0.15);
					curvePoints[2].Y = threeQuarters;
					curvePoints[3].Y = (int)Math.Round((double)threeQuarters - (double)quarter * 0.25);
					curvePoints[4].Y = (int)Math.Round((double)threeQuarters - (double)quarter * 0.4);
					curvePoints[5].Y = (int)Math.Round((double)threeQuarters + (double)quarter * 0.4);
					curvePoints[6].Y = (int)Math.Round((double)threeQuarters + (double)quarter * 0.9);
					curvePoints[7].Y = (int)Math.Round((double)threeQuarters - (double)quarter * 0.5);
					curvePoints[8].Y = (int)Math.Round((double)threeQuarters - (double)quarter * 0.3);
					curvePoints[9].Y = (int)Math.Round((double)threeQuarters - (double)quarter * 0.5);
					pe.Graphics.DrawLines(Pens.Green, curvePoints);
					if (this.pr_antialiasing)
					{
						pe.Graphics.SmoothingMode = SmoothingMode.Default;
					}
					if (this.pr_gwModus == GWModus.Indicate)
					{
						try
						{
							int left = 0;
							int right = diagramWidth - 1;
							// Markers use the inverted background RGB so they stand out against
							// it. The min marker is drawn at three quarters of the diagram height
							// and the max marker at one quarter, so a height of 100 puts them at y
							// 75 and 25.
							limitPen = new Pen(Color.FromArgb(255, 255 - this.pr_backColor.R, 255 - this.pr_backColor.G, 255 - this.pr_backColor.B));
							limitPen.DashStyle = DashStyle.Dash;
							if (hasMinGW)
							{
								int minY = (int)Math.Round((double)diagramHeight / 4.0 * 3.0);
								pe.Graphics.DrawLine(limitPen, left, minY, right, minY);
							}
							if (hasMaxGW)
							{
								int maxY = (int)Math.Round((double)diagramHeight / 4.0);
								pe.Graphics.DrawLine(limitPen, left, maxY, right, maxY);
							}
						}
						catch (Exception ex2)
						{
							// Marker errors are cleared the same way as shading errors, so the
							// bevel still gets drawn.
							ProjectData.SetProjectError(ex2);
							ProjectData.ClearProjectError();
						}
					}
					// Two light lines along the first two rows and columns and two dark lines
					// along the last two form a two-pixel frame in the margin left by the 3D
					// inset. They are drawn in the current transformed coordinates, sized from the
					// control's own width and height.
					if (this.pr_Mode3D)
					{
						borderLight = new Pen(GlobalFile.BorderColorLight, 1f);
						borderDark = new Pen(GlobalFile.BorderColorDark, 1f);
						borderLightLight = new Pen(GlobalFile.BorderColorLightLight, 1f);
						borderDarkDark = new Pen(GlobalFile.BorderColorDarkDark, 1f);
						pe.Graphics.DrawLine(borderLight, 0, 0, 0, base.Height);
						pe.Graphics.DrawLine(borderLightLight, 1, 0, 1, base.Height - 1);
						pe.Graphics.DrawLine(borderLight, 0, 0, base.Width, 0);
						pe.Graphics.DrawLine(borderLightLight, 1, 1, base.Width, 1);
						pe.Graphics.DrawLine(borderDark, base.Width - 2, 1, base.Width - 2, base.Height);
						pe.Graphics.DrawLine(borderDarkDark, base.Width - 1, 0, base.Width - 1, base.Height);
						pe.Graphics.DrawLine(borderDark, 1, base.Height - 2, base.Width - 2, base.Height - 2);
						pe.Graphics.DrawLine(borderDarkDark, 0, base.Height - 1, base.Width, base.Height - 1);
					}
				}
				catch (Exception ex3)
				{
					// Any other failure during painting is shown to the user as the full exception
					// text in a message box, not thrown further.
					ProjectData.SetProjectError(ex3);
					Exception ex4 = ex3;
					Interaction.MsgBox(ex4.ToString(), MsgBoxStyle.OkOnly, null);
					ProjectData.ClearProjectError();
				}
				finally
				{
					// Each GDI+ object created above is disposed here, whether painting finished
					// or failed part way.
					if (backBrush != null)
					{
						backBrush.Dispose();
						backBrush = null;
					}
					if (axisPen != null)
					{
						axisPen.Dispose();
						axisPen = null;
					}
					if (curvePen != null)
					{
						curvePen.Dispose();
						curvePen = null;
					}
					if (borderLight != null)
					{
						borderLight.Dispose();
						borderLight = null;
					}
					if (borderDark != null)
					{
						borderDark.Dispose();
						borderDark = null;
					}
					if (borderLightLight != null)
					{
						borderLightLight.Dispose();
						borderLightLight = null;
					}
					if (borderDarkDark != null)
					{
						borderDarkDark.Dispose();
						borderDarkDark = null;
					}
					if (limitPen != null)
					{
						limitPen.Dispose();
						limitPen = null;
					}
					if (minGWBrush != null)
					{
						minGWBrush.Dispose();
						minGWBrush = null;
					}
					if (maxGWBrush != null)
					{
						maxGWBrush.Dispose();
						maxGWBrush = null;
					}
				}
				// Runs after cleanup; the rotation and translation set above are still on
				// pe.Graphics when the base painting runs.
				base.OnPaint(pe);
			}
		}
	
		/// <summary>
		/// Copies view settings only from another DBReportPro; null or any other field type is
		/// ignored. Width and height are taken only when existingField is false. Only the 3D frame,
		/// transparency, antialiasing, grid visibility, background colour and axis colour are
		/// copied; grid size, limit colours and orientation stay unchanged. No change flag is set
		/// here.
		/// </summary>
		public override void setViewSettings(Feld tmp, bool existingField = false)
		{
			try
			{
				if (tmp != null && tmp is DBReportPro)
				{
					DBReportPro quelle = (DBReportPro)tmp;
					if (!existingField)
					{
						Width = quelle.Width;
						Height = quelle.Height;
					}
					pr_Mode3D = quelle.pr_Mode3D;
					pr_transparent = quelle.pr_transparent;
					pr_antialiasing = quelle.pr_antialiasing;
					pr_showGrid = quelle.pr_showGrid;
					pr_backColor = quelle.pr_backColor;
					pr_axisColor = quelle.pr_axisColor;
					quelle = null;
				}
			}
			catch (Exception e1)
			{
				// A failed copy is written to the error log instead of being thrown to the caller.
				ProjectData.SetProjectError(e1);
				Exception ex = e1;
				GlobalFile.WriteToErrorLog(ex.ToString());
				ProjectData.ClearProjectError();
			}
		}
	}
}
