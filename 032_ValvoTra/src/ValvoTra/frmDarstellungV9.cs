/*
 * Holds the fields of a settings form that edits appearance in three parallel variants, whose
 * control names end in Normal, MouseOver and MouseDown. Each variant has grids for texts and
 * fonts, symbols, blink and colours, plus combo boxes for gradient, image layout, text-image
 * relation, Ausrichtung and Winkel. Each variant also has numeric boxes for text position and for
 * symbol position and size, and a transparency check box. Alongside the controls the form keeps a
 * list of Feld objects, fixed tables of option strings, a mouse-wheel colour step, three key flags
 * and two blink images. The Designer part's Dispose override releases the components container.
 */
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;

namespace ValvoTra
{
	public partial class frmDarstellungV9 : global::System.Windows.Forms.Form
	{
		/// <summary>
		/// Container for non-visual components; the Dispose override in the Designer part disposes
		/// it only when disposing is true and it is not null, and calls base.Dispose in a finally
		/// block either way.
		/// </summary>
		private System.ComponentModel.IContainer components;

		/// <summary>
		/// AccessedThroughProperty records the name of the property through which each backing
		/// field is reached; here the field _btnCancel maps to btnCancel, and every control field
		/// below follows the same underscore-prefixed pattern.
		/// </summary>
		[global::System.Runtime.CompilerServices.AccessedThroughProperty("btnCancel")]
		private global::System.Windows.Forms.Button _btnCancel;
		[global::System.Runtime.CompilerServices.AccessedThroughProperty("btnOK")]
		private global::System.Windows.Forms.Button _btnOK;
		/// <summary>
		/// Two group boxes that stand apart from the per-variant groups, since their names carry no
		/// Normal, MouseOver or MouseDown suffix.
		/// </summary>
		[global::System.Runtime.CompilerServices.AccessedThroughProperty("grpPreview")]
		private global::System.Windows.Forms.GroupBox _grpPreview;
		[global::System.Runtime.CompilerServices.AccessedThroughProperty("grpStyles")]
		private global::System.Windows.Forms.GroupBox _grpStyles;
		/// <summary>
		/// Tab control and its pages; tab page fields are declared for Normal and MouseOver, while
		/// the MouseDown controls are declared without a matching tab page field in this list.
		/// </summary>
		[global::System.Runtime.CompilerServices.AccessedThroughProperty("tabDarstellung")]
		private global::System.Windows.Forms.TabControl _tabDarstellung;
		[global::System.Runtime.CompilerServices.AccessedThroughProperty("tabNormal")]
		private global::System.Windows.Forms.TabPage _tabNormal;
		/// <summary>
		/// Normal variant: each setting pairs a group box with the input control it frames, such as
		/// grpTextsFontsNormal with dgvTextsFontsNormal further down.
		/// </summary>
		[global::System.Runtime.CompilerServices.AccessedThroughProperty("grpTextLocationNormal")]
		private global::System.Windows.Forms.GroupBox _grpTextLocationNormal;
		[global::System.Runtime.CompilerServices.AccessedThroughProperty("grpSymbolLocationNormal")]
		private global::System.Windows.Forms.GroupBox _grpSymbolLocationNormal;
		[global::System.Runtime.CompilerServices.AccessedThroughProperty("grpTextImageRelationNormal")]
		private global::System.Windows.Forms.GroupBox _grpTextImageRelationNormal;
		[global::System.Runtime.CompilerServices.AccessedThroughProperty("grpImageLayoutNormal")]
		private global::System.Windows.Forms.GroupBox _grpImageLayoutNormal;
		[global::System.Runtime.CompilerServices.AccessedThroughProperty("grpTextsFontsNormal")]
		private global::System.Windows.Forms.GroupBox _grpTextsFontsNormal;
		/// <summary>
		/// Grid for the Normal variant's texts and fonts; the symbols, blink and colours grids that
		/// follow use the same group-box-plus-grid pairing.
		/// </summary>
		[global::System.Runtime.CompilerServices.AccessedThroughProperty("dgvTextsFontsNormal")]
		private global::System.Windows.Forms.DataGridView _dgvTextsFontsNormal;
		[global::System.Runtime.CompilerServices.AccessedThroughProperty("grpSymbolsNormal")]
		private global::System.Windows.Forms.GroupBox _grpSymbolsNormal;
		[global::System.Runtime.CompilerServices.AccessedThroughProperty("dgvSymbolsNormal")]
		private global::System.Windows.Forms.DataGridView _dgvSymbolsNormal;
		[global::System.Runtime.CompilerServices.AccessedThroughProperty("grpBlinkNormal")]
		private global::System.Windows.Forms.GroupBox _grpBlinkNormal;
		[global::System.Runtime.CompilerServices.AccessedThroughProperty("dgvBlinkNormal")]
		private global::System.Windows.Forms.DataGridView _dgvBlinkNormal;
		[global::System.Runtime.CompilerServices.AccessedThroughProperty("grpColorsNormal")]
		private global::System.Windows.Forms.GroupBox _grpColorsNormal;
		[global::System.Runtime.CompilerServices.AccessedThroughProperty("dgvColorsNormal")]
		private global::System.Windows.Forms.DataGridView _dgvColorsNormal;
		[global::System.Runtime.CompilerServices.AccessedThroughProperty("tabMouseOver")]
		private global::System.Windows.Forms.TabPage _tabMouseOver;
		/// <summary>
		/// Combo boxes for the Normal variant's text-image relation and image layout; the
		/// five-entry tables _textImageRelations and _imageLayouts further down have matching
		/// names.
		/// </summary>
		[global::System.Runtime.CompilerServices.AccessedThroughProperty("cmbTextImageRelationNormal")]
		private global::System.Windows.Forms.ComboBox _cmbTextImageRelationNormal;
		[global::System.Runtime.CompilerServices.AccessedThroughProperty("cmbImageLayoutNormal")]
		private global::System.Windows.Forms.ComboBox _cmbImageLayoutNormal;
		/// <summary>
		/// Numeric boxes for positions are declared out of order with their labels; the X and Y
		/// boxes for text and symbol of the Normal variant are spread over the following fields.
		/// </summary>
		[global::System.Runtime.CompilerServices.AccessedThroughProperty("nudSymbolXNormal")]
		private global::System.Windows.Forms.NumericUpDown _nudSymbolXNormal;
		[global::System.Runtime.CompilerServices.AccessedThroughProperty("grpGradientNormal")]
		private global::System.Windows.Forms.GroupBox _grpGradientNormal;
		/// <summary>
		/// Normal gradient combo box; _gradients further down holds the two strings "None" and
		/// "Normal", so a list built from it has indexes 0 and 1 only.
		/// </summary>
		[global::System.Runtime.CompilerServices.AccessedThroughProperty("cmbGradientNormal")]
		private global::System.Windows.Forms.ComboBox _cmbGradientNormal;
		/// <summary>
		/// Label1 to Label18 keep generic names, so which caption each carries is set outside these
		/// declarations.
		/// </summary>
		[global::System.Runtime.CompilerServices.AccessedThroughProperty("Label2")]
		private global::System.Windows.Forms.Label _Label2;
		[global::System.Runtime.CompilerServices.AccessedThroughProperty("Label1")]
		private global::System.Windows.Forms.Label _Label1;
		[global::System.Runtime.CompilerServices.AccessedThroughProperty("nudTextYNormal")]
		private global::System.Windows.Forms.NumericUpDown _nudTextYNormal;
		[global::System.Runtime.CompilerServices.AccessedThroughProperty("Label3")]
		private global::System.Windows.Forms.Label _Label3;
		[global::System.Runtime.CompilerServices.AccessedThroughProperty("Label4")]
		private global::System.Windows.Forms.Label _Label4;
		[global::System.Runtime.CompilerServices.AccessedThroughProperty("nudTextXNormal")]
		private global::System.Windows.Forms.NumericUpDown _nudTextXNormal;
		[global::System.Runtime.CompilerServices.AccessedThroughProperty("nudSymbolYNormal")]
		private global::System.Windows.Forms.NumericUpDown _nudSymbolYNormal;
		/// <summary>
		/// MouseOver variant grids, one group box and one DataGridView per setting, mirroring the
		/// four Normal grids for texts and fonts, symbols, blink and colours.
		/// </summary>
		[global::System.Runtime.CompilerServices.AccessedThroughProperty("grpTextsFontsMouseOver")]
		private global::System.Windows.Forms.GroupBox _grpTextsFontsMouseOver;
		[global::System.Runtime.CompilerServices.AccessedThroughProperty("dgvTextsFontsMouseOver")]
		private global::System.Windows.Forms.DataGridView _dgvTextsFontsMouseOver;
		[global::System.Runtime.CompilerServices.AccessedThroughProperty("grpSymbolsMouseOver")]
		private global::System.Windows.Forms.GroupBox _grpSymbolsMouseOver;
		[global::System.Runtime.CompilerServices.AccessedThroughProperty("dgvSymbolsMouseOver")]
		private global::System.Windows.Forms.DataGridView _dgvSymbolsMouseOver;
		[global::System.Runtime.CompilerServices.AccessedThroughProperty("grpBlinkMouseOver")]
		private global::System.Windows.Forms.GroupBox _grpBlinkMouseOver;
		[global::System.Runtime.CompilerServices.AccessedThroughProperty("dgvBlinkMouseOver")]
		private global::System.Windows.Forms.DataGridView _dgvBlinkMouseOver;
		[global::System.Runtime.CompilerServices.AccessedThroughProperty("grpColorsMouseOver")]
		private global::System.Windows.Forms.GroupBox _grpColorsMouseOver;
		[global::System.Runtime.CompilerServices.AccessedThroughProperty("dgvColorsMouseOver")]
		private global::System.Windows.Forms.DataGridView _dgvColorsMouseOver;
		/// <summary>
		/// MouseDown variant grids, following the same four-grid layout as Normal and MouseOver.
		/// </summary>
		[global::System.Runtime.CompilerServices.AccessedThroughProperty("grpTextsFontsMouseDown")]
		private global::System.Windows.Forms.GroupBox _grpTextsFontsMouseDown;
		[global::System.Runtime.CompilerServices.AccessedThroughProperty("dgvTextsFontsMouseDown")]
		private global::System.Windows.Forms.DataGridView _dgvTextsFontsMouseDown;
		[global::System.Runtime.CompilerServices.AccessedThroughProperty("grpSymbolsMouseDown")]
		private global::System.Windows.Forms.GroupBox _grpSymbolsMouseDown;
		[global::System.Runtime.CompilerServices.AccessedThroughProperty("dgvSymbolsMouseDown")]
		private global::System.Windows.Forms.DataGridView _dgvSymbolsMouseDown;
		[global::System.Runtime.CompilerServices.AccessedThroughProperty("grpBlinkMouseDown")]
		private global::System.Windows.Forms.GroupBox _grpBlinkMouseDown;
		[global::System.Runtime.CompilerServices.AccessedThroughProperty("dgvBlinkMouseDown")]
		private global::System.Windows.Forms.DataGridView _dgvBlinkMouseDown;
		[global::System.Runtime.CompilerServices.AccessedThroughProperty("grpColorsMouseDown")]
		private global::System.Windows.Forms.GroupBox _grpColorsMouseDown;
		[global::System.Runtime.CompilerServices.AccessedThroughProperty("dgvColorsMouseDown")]
		private global::System.Windows.Forms.DataGridView _dgvColorsMouseDown;
		/// <summary>
		/// MouseOver gradient, text location, symbol location, text-image relation and image layout
		/// controls, in the same group-box-then-control pattern as the Normal ones.
		/// </summary>
		[global::System.Runtime.CompilerServices.AccessedThroughProperty("grpGradientMouseOver")]
		private global::System.Windows.Forms.GroupBox _grpGradientMouseOver;
		[global::System.Runtime.CompilerServices.AccessedThroughProperty("cmbGradientMouseOver")]
		private global::System.Windows.Forms.ComboBox _cmbGradientMouseOver;
		[global::System.Runtime.CompilerServices.AccessedThroughProperty("grpTextLocationMouseOver")]
		private global::System.Windows.Forms.GroupBox _grpTextLocationMouseOver;
		[global::System.Runtime.CompilerServices.AccessedThroughProperty("nudTextYMouseOver")]
		private global::System.Windows.Forms.NumericUpDown _nudTextYMouseOver;
		[global::System.Runtime.CompilerServices.AccessedThroughProperty("Label5")]
		private global::System.Windows.Forms.Label _Label5;
		[global::System.Runtime.CompilerServices.AccessedThroughProperty("Label6")]
		private global::System.Windows.Forms.Label _Label6;
		[global::System.Runtime.CompilerServices.AccessedThroughProperty("nudTextXMouseOver")]
		private global::System.Windows.Forms.NumericUpDown _nudTextXMouseOver;
		[global::System.Runtime.CompilerServices.AccessedThroughProperty("grpSymbolLocationMouseOver")]
		private global::System.Windows.Forms.GroupBox _grpSymbolLocationMouseOver;
		[global::System.Runtime.CompilerServices.AccessedThroughProperty("nudSymbolYMouseOver")]
		private global::System.Windows.Forms.NumericUpDown _nudSymbolYMouseOver;
		[global::System.Runtime.CompilerServices.AccessedThroughProperty("Label7")]
		private global::System.Windows.Forms.Label _Label7;
		[global::System.Runtime.CompilerServices.AccessedThroughProperty("Label8")]
		private global::System.Windows.Forms.Label _Label8;
		[global::System.Runtime.CompilerServices.AccessedThroughProperty("nudSymbolXMouseOver")]
		private global::System.Windows.Forms.NumericUpDown _nudSymbolXMouseOver;
		[global::System.Runtime.CompilerServices.AccessedThroughProperty("grpTextImageRelationMouseOver")]
		private global::System.Windows.Forms.GroupBox _grpTextImageRelationMouseOver;
		[global::System.Runtime.CompilerServices.AccessedThroughProperty("cmbTextImageRelationMouseOver")]
		private global::System.Windows.Forms.ComboBox _cmbTextImageRelationMouseOver;
		[global::System.Runtime.CompilerServices.AccessedThroughProperty("grpImageLayoutMouseOver")]
		private global::System.Windows.Forms.GroupBox _grpImageLayoutMouseOver;
		[global::System.Runtime.CompilerServices.AccessedThroughProperty("cmbImageLayoutMouseOver")]
		private global::System.Windows.Forms.ComboBox _cmbImageLayoutMouseOver;
		/// <summary>
		/// MouseDown counterparts of the gradient, location, text-image relation and image layout
		/// controls.
		/// </summary>
		[global::System.Runtime.CompilerServices.AccessedThroughProperty("grpGradientMouseDown")]
		private global::System.Windows.Forms.GroupBox _grpGradientMouseDown;
		[global::System.Runtime.CompilerServices.AccessedThroughProperty("cmbGradientMouseDown")]
		private global::System.Windows.Forms.ComboBox _cmbGradientMouseDown;
		[global::System.Runtime.CompilerServices.AccessedThroughProperty("grpTextLocationMouseDown")]
		private global::System.Windows.Forms.GroupBox _grpTextLocationMouseDown;
		[global::System.Runtime.CompilerServices.AccessedThroughProperty("nudTextYMouseDown")]
		private global::System.Windows.Forms.NumericUpDown _nudTextYMouseDown;
		[global::System.Runtime.CompilerServices.AccessedThroughProperty("Label9")]
		private global::System.Windows.Forms.Label _Label9;
		[global::System.Runtime.CompilerServices.AccessedThroughProperty("Label10")]
		private global::System.Windows.Forms.Label _Label10;
		[global::System.Runtime.CompilerServices.AccessedThroughProperty("nudTextXMouseDown")]
		private global::System.Windows.Forms.NumericUpDown _nudTextXMouseDown;
		[global::System.Runtime.CompilerServices.AccessedThroughProperty("grpSymbolLocationMouseDown")]
		private global::System.Windows.Forms.GroupBox _grpSymbolLocationMouseDown;
		[global::System.Runtime.CompilerServices.AccessedThroughProperty("nudSymbolYMouseDown")]
		private global::System.Windows.Forms.NumericUpDown _nudSymbolYMouseDown;
		[global::System.Runtime.CompilerServices.AccessedThroughProperty("Label11")]
		private global::System.Windows.Forms.Label _Label11;
		[global::System.Runtime.CompilerServices.AccessedThroughProperty("Label12")]
		private global::System.Windows.Forms.Label _Label12;
		[global::System.Runtime.CompilerServices.AccessedThroughProperty("nudSymbolXMouseDown")]
		private global::System.Windows.Forms.NumericUpDown _nudSymbolXMouseDown;
		[global::System.Runtime.CompilerServices.AccessedThroughProperty("grpTextImageRelationMouseDown")]
		private global::System.Windows.Forms.GroupBox _grpTextImageRelationMouseDown;
		[global::System.Runtime.CompilerServices.AccessedThroughProperty("cmbTextImageRelationMouseDown")]
		private global::System.Windows.Forms.ComboBox _cmbTextImageRelationMouseDown;
		[global::System.Runtime.CompilerServices.AccessedThroughProperty("grpImageLayoutMouseDown")]
		private global::System.Windows.Forms.GroupBox _grpImageLayoutMouseDown;
		[global::System.Runtime.CompilerServices.AccessedThroughProperty("cmbImageLayoutMouseDown")]
		private global::System.Windows.Forms.ComboBox _cmbImageLayoutMouseDown;
		/// <summary>
		/// Two group boxes with generic names, GroupBox2 and GroupBox1; their placement is decided
		/// elsewhere.
		/// </summary>
		[global::System.Runtime.CompilerServices.AccessedThroughProperty("GroupBox2")]
		private global::System.Windows.Forms.GroupBox _GroupBox2;
		[global::System.Runtime.CompilerServices.AccessedThroughProperty("GroupBox1")]
		private global::System.Windows.Forms.GroupBox _GroupBox1;
		/// <summary>
		/// Symbol height and width boxes, declared for MouseDown, MouseOver and Normal in that
		/// order, each pair with two labels between them.
		/// </summary>
		[global::System.Runtime.CompilerServices.AccessedThroughProperty("nudSymbolHMouseDown")]
		private global::System.Windows.Forms.NumericUpDown _nudSymbolHMouseDown;
		[global::System.Runtime.CompilerServices.AccessedThroughProperty("Label15")]
		private global::System.Windows.Forms.Label _Label15;
		[global::System.Runtime.CompilerServices.AccessedThroughProperty("Label16")]
		private global::System.Windows.Forms.Label _Label16;
		[global::System.Runtime.CompilerServices.AccessedThroughProperty("nudSymbolWMouseDown")]
		private global::System.Windows.Forms.NumericUpDown _nudSymbolWMouseDown;
		[global::System.Runtime.CompilerServices.AccessedThroughProperty("nudSymbolHMouseOver")]
		private global::System.Windows.Forms.NumericUpDown _nudSymbolHMouseOver;
		[global::System.Runtime.CompilerServices.AccessedThroughProperty("Label13")]
		private global::System.Windows.Forms.Label _Label13;
		[global::System.Runtime.CompilerServices.AccessedThroughProperty("Label14")]
		private global::System.Windows.Forms.Label _Label14;
		[global::System.Runtime.CompilerServices.AccessedThroughProperty("nudSymbolWMouseOver")]
		private global::System.Windows.Forms.NumericUpDown _nudSymbolWMouseOver;
		[global::System.Runtime.CompilerServices.AccessedThroughProperty("nudSymbolHNormal")]
		private global::System.Windows.Forms.NumericUpDown _nudSymbolHNormal;
		[global::System.Runtime.CompilerServices.AccessedThroughProperty("Label17")]
		private global::System.Windows.Forms.Label _Label17;
		[global::System.Runtime.CompilerServices.AccessedThroughProperty("Label18")]
		private global::System.Windows.Forms.Label _Label18;
		[global::System.Runtime.CompilerServices.AccessedThroughProperty("nudSymbolWNormal")]
		private global::System.Windows.Forms.NumericUpDown _nudSymbolWNormal;
		/// <summary>
		/// Shape grid inside its group box; among these fields it is declared for the Normal
		/// variant alone, and _fieldShapes further down lists three shape names.
		/// </summary>
		[global::System.Runtime.CompilerServices.AccessedThroughProperty("grpShapeNormal")]
		private global::System.Windows.Forms.GroupBox _grpShapeNormal;
		[global::System.Runtime.CompilerServices.AccessedThroughProperty("dgvShapeNormal")]
		private global::System.Windows.Forms.DataGridView _dgvShapeNormal;
		/// <summary>
		/// Ausrichtung and Winkel combo boxes, declared for Normal, then MouseDown, then MouseOver.
		/// </summary>
		[global::System.Runtime.CompilerServices.AccessedThroughProperty("grpAusrichtungNormal")]
		private global::System.Windows.Forms.GroupBox _grpAusrichtungNormal;
		[global::System.Runtime.CompilerServices.AccessedThroughProperty("cmbAusrichtungNormal")]
		private global::System.Windows.Forms.ComboBox _cmbAusrichtungNormal;
		[global::System.Runtime.CompilerServices.AccessedThroughProperty("grpWinkelNormal")]
		private global::System.Windows.Forms.GroupBox _grpWinkelNormal;
		[global::System.Runtime.CompilerServices.AccessedThroughProperty("cmbWinkelNormal")]
		private global::System.Windows.Forms.ComboBox _cmbWinkelNormal;
		[global::System.Runtime.CompilerServices.AccessedThroughProperty("grpAusrichtungMouseDown")]
		private global::System.Windows.Forms.GroupBox _grpAusrichtungMouseDown;
		[global::System.Runtime.CompilerServices.AccessedThroughProperty("cmbAusrichtungMouseDown")]
		private global::System.Windows.Forms.ComboBox _cmbAusrichtungMouseDown;
		[global::System.Runtime.CompilerServices.AccessedThroughProperty("grpWinkelMouseDown")]
		private global::System.Windows.Forms.GroupBox _grpWinkelMouseDown;
		[global::System.Runtime.CompilerServices.AccessedThroughProperty("cmbWinkelMouseDown")]
		private global::System.Windows.Forms.ComboBox _cmbWinkelMouseDown;
		[global::System.Runtime.CompilerServices.AccessedThroughProperty("grpAusrichtungMouseOver")]
		private global::System.Windows.Forms.GroupBox _grpAusrichtungMouseOver;
		[global::System.Runtime.CompilerServices.AccessedThroughProperty("cmbAusrichtungMouseOver")]
		private global::System.Windows.Forms.ComboBox _cmbAusrichtungMouseOver;
		[global::System.Runtime.CompilerServices.AccessedThroughProperty("grpWinkelMouseOver")]
		private global::System.Windows.Forms.GroupBox _grpWinkelMouseOver;
		[global::System.Runtime.CompilerServices.AccessedThroughProperty("cmbWinkelMouseOver")]
		private global::System.Windows.Forms.ComboBox _cmbWinkelMouseOver;
		/// <summary>
		/// Transparency check boxes with their group boxes, one pair per variant; note that for
		/// Normal the check box is declared before its group box, for the other two after it.
		/// </summary>
		[global::System.Runtime.CompilerServices.AccessedThroughProperty("chkTransparentNormal")]
		private global::System.Windows.Forms.CheckBox _chkTransparentNormal;
		[global::System.Runtime.CompilerServices.AccessedThroughProperty("grpTransparentNormal")]
		private global::System.Windows.Forms.GroupBox _grpTransparentNormal;
		[global::System.Runtime.CompilerServices.AccessedThroughProperty("grpTransparentMouseDown")]
		private global::System.Windows.Forms.GroupBox _grpTransparentMouseDown;
		[global::System.Runtime.CompilerServices.AccessedThroughProperty("chkTransparentMouseDown")]
		private global::System.Windows.Forms.CheckBox _chkTransparentMouseDown;
		[global::System.Runtime.CompilerServices.AccessedThroughProperty("grpTransparentMouseOver")]
		private global::System.Windows.Forms.GroupBox _grpTransparentMouseOver;
		[global::System.Runtime.CompilerServices.AccessedThroughProperty("chkTransparentMouseOver")]
		private global::System.Windows.Forms.CheckBox _chkTransparentMouseOver;

		// Interne Variablen
		private List<Feld> _fields = new List<Feld>();
		/// <summary>
		/// Five image layout display strings in fixed order, so position 0 is "Image as Background"
		/// and position 4 is "Image left of Text"; any code that maps a selected index to a layout
		/// depends on this order.
		/// </summary>
		private string[] _imageLayouts = {
			"Image as Background",
			"Image above Text",
			"Image under Text",
			"Image right of Text",
			"Image left of Text"
		};

		/// <summary>
		/// Two gradient choices, "None" at index 0 and "Normal" at index 1.
		/// </summary>
		private string[] _gradients = { "None", "Normal" };
		/// <summary>
		/// Five text-image relation names, from "Overlay" at index 0 to "TextImageRelation_Auto2"
		/// at index 4; the order is fixed by the array literal.
		/// </summary>
		private string[] _textImageRelations = {
			"Overlay",
			"FloatingImageRight",
			"FloatingImageLeft",
			"TextImageRelation_Auto1",
			"TextImageRelation_Auto2"
		};
		/// <summary>
		/// Four quarter-turn labels where the label at index i reads i times 90 degrees, for
		/// example index 2 is "180°" and index 3 is "270°".
		/// </summary>
		private string[] _angles = { "0°", "90°", "180°", "270°" };
		/// <summary>
		/// Nine alignment names laid out as three rows (Top, Middle, Bottom) of three columns
		/// (Left, Center, Right), so index equals row * 3 + column; MiddleRight is 1 * 3 + 2 = 5
		/// and BottomLeft is 2 * 3 + 0 = 6.
		/// </summary>
		private string[] _alignments = {
			"TopLeft",
			"TopCenter",
			"TopRight",
			"MiddleLeft",
			"MiddleCenter",
			"MiddleRight",
			"BottomLeft",
			"BottomCenter",
			"BottomRight"
		};
		/// <summary>
		/// Step size of 5 for colour changes by mouse wheel; as a const it is fixed at compile time
		/// and shared by all instances of the form.
		/// </summary>
		private const int _MouseWheelColorStep = 5;
		/// <summary>
		/// Flag for the R key; like the G and B flags below it starts false, the default for a bool
		/// field, and changes only when other code sets it.
		/// </summary>
		private bool _Key_R_Pressed;
		/// <summary>
		/// Flag for the G key, initially false.
		/// </summary>
		private bool _Key_G_Pressed;
		/// <summary>
		/// Flag for the B key, initially false.
		/// </summary>
		private bool _Key_B_Pressed;

		// Blink-Bilder
		private System.Drawing.Image _BlinkYesImage;
		/// <summary>
		/// Images for the yes and no blink states; both fields are null until assigned, so readers
		/// must expect null before that.
		/// </summary>
		private System.Drawing.Image _BlinkNoImage;
		/// <summary>
		/// Three shape names, "Rectangle" at index 0, "Ellipse" at index 1 and "RoundRect" at index
		/// 2.
		/// </summary>
		private string[] _fieldShapes = { "Rectangle", "Ellipse", "RoundRect" };
	}
}
