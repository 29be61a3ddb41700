/*
 * A Windows Forms control for picking a color through a hue/saturation wheel, opacity, RGB and HSV
 * bars with numeric boxes, a known-color combo box, a 22-swatch palette and an eyedropper. The
 * color is kept twice, as channels _Alpha/_Red/_Green/_Blue and as _H (0-359), _S and _V (0-100),
 * and most inputs rewrite one set and derive the other via GetHSVFromRGB or RGBColorFromHSV. Mouse
 * presses are hit-tested against stored regions to set _modificationSource, and CalculateNewColor
 * then maps drags onto the fields and numeric boxes, whose handlers stay idle until release. OK
 * builds _selectedColor and closes the editor-service drop-down.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Drawing.Imaging;
using System.Runtime.CompilerServices;
using System.Windows.Forms;
using System.Windows.Forms.Design;
using Microsoft.VisualBasic;

namespace ValvoTra
{
    /// <summary>
    /// Provides UI elements to select colors.
    /// </summary>
    public partial class CustomColorEditor : UserControl
    {
        /// <summary>
        /// Child controls created in InitializeComponent, each reached through the internal
        /// property of the same name without the underscore; the setters for every button, numeric
        /// box and the combo box attach that control's event handlers.
        /// </summary>
        private Button _btnCancel;
        private Button _btnOK;
        private Label _lblV;
        private Label _lblS;
        private Label _lblH;
        private Label _lblHSV;
        private Panel _pnlH;
        private Panel _pnlS;
        private Panel _pnlV;
        private NumericUpDown _nudH;
        private NumericUpDown _nudV;
        private NumericUpDown _nudS;
        private Label _lblB;
        private Label _lblG;
        private Label _lblR;
        private Label _lblA;
        private Label _lblRGB;
        private Label _lblAlpha;
        private Panel _pnlR;
        private Panel _pnlG;
        private Panel _pnlA;
        private Panel _pnlB;
        private NumericUpDown _nudA;
        private NumericUpDown _nudR;
        private NumericUpDown _nudB;
        private NumericUpDown _nudG;
        private Panel _pnlSelectedColor;
        private Panel _pnlColorCircle;
        /// <summary>
        /// The 22 swatch panels pnlCol1 to pnlCol22; the import and export handlers find them by
        /// these Name strings, so the names must keep the pnlCol-plus-number pattern.
        /// </summary>
        private Panel _pnlCol22;
        private Panel _pnlCol11;
        private Panel _pnlCol21;
        private Panel _pnlCol10;
        private Panel _pnlCol20;
        private Panel _pnlCol9;
        private Panel _pnlCol19;
        private Panel _pnlCol8;
        private Panel _pnlCol18;
        private Panel _pnlCol7;
        private Panel _pnlCol17;
        private Panel _pnlCol6;
        private Panel _pnlCol16;
        private Panel _pnlCol5;
        private Panel _pnlCol15;
        private Panel _pnlCol4;
        private Panel _pnlCol14;
        private Panel _pnlCol3;
        private Panel _pnlCol13;
        private Panel _pnlCol2;
        private Panel _pnlCol12;
        private Button _btnEyeDropper;
        private Panel _pnlPalette;
        private ComboBox _cmbSysColors;
        private Button _btnImportPalette;
        private Button _btnExportPalette;
        private Label _lblPalette;
        private Button _btnDefaultPalette;
        private Panel _pnlCol1;

        /// <summary>
        /// About 57.2958; GetPoint divides degrees by it to get radians, and CalcDegrees multiplies
        /// an arctangent by it to get degrees.
        /// </summary>
        private const double DEGREES_PER_RADIAN = 180.0d / Math.PI;

        /// <summary>
        /// Number of entries built by GetColors and GetPoints, both indexed by the same i scaled by
        /// 360/1536, which is about 4.27 steps per degree.
        /// </summary>
        private const int COLOR_COUNT = 1536;

        //States that specify whether user is modifying one color indicator and doing so with the mouse
        private enum ColorModificationSource
        {
            /// <summary>
            /// None means no drag is in progress; MouseUp restores it, and the numeric-box handlers
            /// only act in this state, so values CalculateNewColor pushes into the boxes during a
            /// drag do not feed back.
            /// </summary>
            None,
            /// <summary>
            /// ColorCircle drives H and S from the wheel position and forces V to 100; each
            /// remaining member names the single bar being dragged.
            /// </summary>
            ColorCircle,
            RGB_Alpha,
            RGB_Red,
            RGB_Green,
            RGB_Blue,
            HSV_Hue,
            HSV_Saturation,
            HSV_Value
        }

        //Zoom factor for the area captured by the eye dropper
        private const int ZOOMFACTOR = 5;

        //Selected color value
        private Color _selectedColor;

        //Region of the drawing contexts used to modify colors
        private Region _circleRegion;
        /// <summary>
        /// Hit-test regions in control client coordinates, together with _circleRegion above,
        /// tested in this same order by the MouseDown handler; a null region is skipped, and
        /// Dispose releases every one.
        /// </summary>
        private Region _AlphaRegion;
        private Region _RedRegion;
        private Region _GreenRegion;
        private Region _BlueRegion;
        private Region _HRegion;
        private Region _SRegion;
        private Region _VRegion;

        //Source of color modification
        private ColorModificationSource _modificationSource;

        //Current mouse position within the color selection bar from the left
        private int _colorPointX;

        //Current mouse position within the color selection bar from the top
        private int _colorPointY;

        //Ratio for RGB calculations 
        private double _RGBFactor;

        //Ratio for H calculations 
        private double _HFactor;

        //Ratio for S and V calculations 
        private double _SVFactor;

        //Byte for current opacity set on Alpha bar
        private byte _Alpha;

        //Byte for current color set on Red bar
        private byte _Red;

        //Byte for current color set on Green bar
        private byte _Green;

        //Byte for current color set on Blue bar
        private byte _Blue;

        //Integer for current color set on Hue bar
        private int _H;

        //Integer for current color set on Saturation bar
        private int _S;

        //Integer for current color set on Value bar
        private int _V;

        //DialogResult from OK (DialogResult.OK) or cancel (DialogResult.Cancel) buttons
        private DialogResult _dialogResult;

        //Service used for closing the drop down editor
        private IWindowsFormsEditorService _service;

        //Set if alpha is allowed
        private bool _alphaEnabled;

        //Buffered bitmaps for more performance
        private Bitmap _texturedBMP;
        /// <summary>
        /// Cached drawing bitmaps, released in Dispose along with _texturedBMP.
        /// </summary>
        private Bitmap _linearGradientBMP;
        private Bitmap _ColorWheelBMP;

        //Position of the center of the color selection wheel control
        private Point _circleCenter;

        //Radius of the color selection wheel control
        private int _circleRadius;

        /// <summary>
        /// Help handler attached in both constructors; it passes the containing form and a fixed
        /// numeric id to GlobalFile.CallHelp.
        /// </summary>
        private void CustomColorEditor_HelpRequested(object sender, System.Windows.Forms.HelpEventArgs hlpevent)
        {
            // FindForm returns null when the control is not placed on a form, and that null is
            // then what CallHelp receives.
            GlobalFile.CallHelp(this.FindForm(), 80250);
        }
        
        //For EyeDropper button
        private Bitmap _zoomBMP;
        /// <summary>
        /// Last screen pixel sampled by btnEyeDropper_MouseMove; btnEyeDropper_MouseUp copies it
        /// into the channels. Before any sample it is the default Color, whose channels are all
        /// zero.
        /// </summary>
        private Color _eyeDropperColor;
        /// <summary>
        /// Set when the eyedropper button is pressed with the left button and cleared when it is
        /// released.
        /// </summary>
        private bool _usingEyeDropper;
        /// <summary>
        /// The setter moves the Click handler from the old button to the new one, so
        /// InitializeComponent's single assignment is what wires btnCancel_Click.
        /// </summary>
        internal virtual Button btnCancel
        {
            get
            {
                return _btnCancel;
            }

            // Synchronized makes the setter lock on this instance, so concurrent calls cannot
            // interleave the detach, replace and attach steps.
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                // A fresh delegate still detaches the earlier one, because delegate removal
                // matches on target and method rather than on the delegate instance.
                EventHandler value_1 = new EventHandler(btnCancel_Click);
                if (_btnCancel != null)
                {
                    _btnCancel.Click -= value_1;
                }

                // Assigning null leaves the old button detached and attaches nothing.
                _btnCancel = value;
                if (_btnCancel != null)
                {
                    _btnCancel.Click += value_1;
                }
            }
        }

        /// <summary>
        /// Same detach-then-attach pattern as btnCancel, wiring btnOK_Click.
        /// </summary>
        internal virtual Button btnOK
        {
            get
            {
                return _btnOK;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler value_1 = new EventHandler(btnOK_Click);
                if (_btnOK != null)
                {
                    _btnOK.Click -= value_1;
                }

                _btnOK = value;
                if (_btnOK != null)
                {
                    _btnOK.Click += value_1;
                }
            }
        }

        /// <summary>
        /// Labels, bar panels, the selected-color panel, the wheel panel and the swatches use plain
        /// wrappers whose setters attach no handlers.
        /// </summary>
        internal virtual Label lblV
        {
            get
            {
                return _lblV;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _lblV = value;
            }
        }

        internal virtual Label lblS
        {
            get
            {
                return _lblS;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _lblS = value;
            }
        }

        internal virtual Label lblH
        {
            get
            {
                return _lblH;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _lblH = value;
            }
        }

        internal virtual Label lblHSV
        {
            get
            {
                return _lblHSV;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _lblHSV = value;
            }
        }

        internal virtual Panel pnlH
        {
            get
            {
                return _pnlH;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _pnlH = value;
            }
        }

        internal virtual Panel pnlS
        {
            get
            {
                return _pnlS;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _pnlS = value;
            }
        }

        internal virtual Panel pnlV
        {
            get
            {
                return _pnlV;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _pnlV = value;
            }
        }

        /// <summary>
        /// nudH, nudS and nudV share NumericUpDown_HSV_ValueChanged, which tells them apart by
        /// comparing sender with these properties.
        /// </summary>
        internal virtual NumericUpDown nudH
        {
            get
            {
                return _nudH;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler value_1 = new EventHandler(NumericUpDown_HSV_ValueChanged);
                if (_nudH != null)
                {
                    _nudH.ValueChanged -= value_1;
                }

                _nudH = value;
                if (_nudH != null)
                {
                    _nudH.ValueChanged += value_1;
                }
            }
        }

        internal virtual NumericUpDown nudV
        {
            get
            {
                return _nudV;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler value_1 = new EventHandler(NumericUpDown_HSV_ValueChanged);
                if (_nudV != null)
                {
                    _nudV.ValueChanged -= value_1;
                }

                _nudV = value;
                if (_nudV != null)
                {
                    _nudV.ValueChanged += value_1;
                }
            }
        }

        internal virtual NumericUpDown nudS
        {
            get
            {
                return _nudS;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler value_1 = new EventHandler(NumericUpDown_HSV_ValueChanged);
                if (_nudS != null)
                {
                    _nudS.ValueChanged -= value_1;
                }

                _nudS = value;
                if (_nudS != null)
                {
                    _nudS.ValueChanged += value_1;
                }
            }
        }

        internal virtual Label lblB
        {
            get
            {
                return _lblB;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _lblB = value;
            }
        }

        internal virtual Label lblG
        {
            get
            {
                return _lblG;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _lblG = value;
            }
        }

        internal virtual Label lblR
        {
            get
            {
                return _lblR;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _lblR = value;
            }
        }

        internal virtual Label lblA
        {
            get
            {
                return _lblA;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _lblA = value;
            }
        }

        internal virtual Label lblRGB
        {
            get
            {
                return _lblRGB;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _lblRGB = value;
            }
        }

        internal virtual Label lblAlpha
        {
            get
            {
                return _lblAlpha;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _lblAlpha = value;
            }
        }

        internal virtual Panel pnlR
        {
            get
            {
                return _pnlR;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _pnlR = value;
            }
        }

        internal virtual Panel pnlG
        {
            get
            {
                return _pnlG;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _pnlG = value;
            }
        }

        internal virtual Panel pnlA
        {
            get
            {
                return _pnlA;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _pnlA = value;
            }
        }

        internal virtual Panel pnlB
        {
            get
            {
                return _pnlB;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _pnlB = value;
            }
        }

        /// <summary>
        /// nudA, nudR, nudG and nudB share NumericUpDown_RGB_ValueChanged; the constructors disable
        /// nudA when alpha is off, so the user cannot type a new opacity then.
        /// </summary>
        internal virtual NumericUpDown nudA
        {
            get
            {
                return _nudA;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler value_1 = new EventHandler(NumericUpDown_RGB_ValueChanged);
                if (_nudA != null)
                {
                    _nudA.ValueChanged -= value_1;
                }

                _nudA = value;
                if (_nudA != null)
                {
                    _nudA.ValueChanged += value_1;
                }
            }
        }

        internal virtual NumericUpDown nudR
        {
            get
            {
                return _nudR;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler value_1 = new EventHandler(NumericUpDown_RGB_ValueChanged);
                if (_nudR != null)
                {
                    _nudR.ValueChanged -= value_1;
                }

                _nudR = value;
                if (_nudR != null)
                {
                    _nudR.ValueChanged += value_1;
                }
            }
        }

        internal virtual NumericUpDown nudB
        {
            get
            {
                return _nudB;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler value_1 = new EventHandler(NumericUpDown_RGB_ValueChanged);
                if (_nudB != null)
                {
                    _nudB.ValueChanged -= value_1;
                }

                _nudB = value;
                if (_nudB != null)
                {
                    _nudB.ValueChanged += value_1;
                }
            }
        }

        internal virtual NumericUpDown nudG
        {
            get
            {
                return _nudG;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler value_1 = new EventHandler(NumericUpDown_RGB_ValueChanged);
                if (_nudG != null)
                {
                    _nudG.ValueChanged -= value_1;
                }

                _nudG = value;
                if (_nudG != null)
                {
                    _nudG.ValueChanged += value_1;
                }
            }
        }

        internal virtual Panel pnlSelectedColor
        {
            get
            {
                return _pnlSelectedColor;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _pnlSelectedColor = value;
            }
        }

        internal virtual Panel pnlColorCircle
        {
            get
            {
                return _pnlColorCircle;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _pnlColorCircle = value;
            }
        }

        internal virtual Panel pnlCol22
        {
            get
            {
                return _pnlCol22;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _pnlCol22 = value;
            }
        }

        internal virtual Panel pnlCol11
        {
            get
            {
                return _pnlCol11;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _pnlCol11 = value;
            }
        }

        internal virtual Panel pnlCol21
        {
            get
            {
                return _pnlCol21;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _pnlCol21 = value;
            }
        }

        internal virtual Panel pnlCol10
        {
            get
            {
                return _pnlCol10;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _pnlCol10 = value;
            }
        }

        internal virtual Panel pnlCol20
        {
            get
            {
                return _pnlCol20;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _pnlCol20 = value;
            }
        }

        internal virtual Panel pnlCol9
        {
            get
            {
                return _pnlCol9;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _pnlCol9 = value;
            }
        }

        internal virtual Panel pnlCol19
        {
            get
            {
                return _pnlCol19;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _pnlCol19 = value;
            }
        }

        internal virtual Panel pnlCol8
        {
            get
            {
                return _pnlCol8;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _pnlCol8 = value;
            }
        }

        internal virtual Panel pnlCol18
        {
            get
            {
                return _pnlCol18;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _pnlCol18 = value;
            }
        }

        internal virtual Panel pnlCol7
        {
            get
            {
                return _pnlCol7;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _pnlCol7 = value;
            }
        }

        internal virtual Panel pnlCol17
        {
            get
            {
                return _pnlCol17;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _pnlCol17 = value;
            }
        }

        internal virtual Panel pnlCol6
        {
            get
            {
                return _pnlCol6;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _pnlCol6 = value;
            }
        }

        internal virtual Panel pnlCol16
        {
            get
            {
                return _pnlCol16;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _pnlCol16 = value;
            }
        }

        internal virtual Panel pnlCol5
        {
            get
            {
                return _pnlCol5;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _pnlCol5 = value;
            }
        }

        internal virtual Panel pnlCol15
        {
            get
            {
                return _pnlCol15;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _pnlCol15 = value;
            }
        }

        internal virtual Panel pnlCol4
        {
            get
            {
                return _pnlCol4;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _pnlCol4 = value;
            }
        }

        internal virtual Panel pnlCol14
        {
            get
            {
                return _pnlCol14;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _pnlCol14 = value;
            }
        }

        internal virtual Panel pnlCol3
        {
            get
            {
                return _pnlCol3;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _pnlCol3 = value;
            }
        }

        internal virtual Panel pnlCol13
        {
            get
            {
                return _pnlCol13;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _pnlCol13 = value;
            }
        }

        internal virtual Panel pnlCol2
        {
            get
            {
                return _pnlCol2;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _pnlCol2 = value;
            }
        }

        internal virtual Panel pnlCol12
        {
            get
            {
                return _pnlCol12;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _pnlCol12 = value;
            }
        }

        /// <summary>
        /// The eyedropper uses five mouse handlers: enter and leave toggle the flat border, down
        /// starts sampling, move samples the screen while the left button is held, and up applies
        /// the last sample.
        /// </summary>
        internal virtual Button btnEyeDropper
        {
            get
            {
                return _btnEyeDropper;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                MouseEventHandler value_1 = new MouseEventHandler(btnEyeDropper_MouseUp);
                MouseEventHandler value_2 = new MouseEventHandler(btnEyeDropper_MouseDown);
                MouseEventHandler value_3 = new MouseEventHandler(btnEyeDropper_MouseMove);
                EventHandler value_4 = new EventHandler(btnEyeDropper_MouseLeave);
                EventHandler value_5 = new EventHandler(btnEyeDropper_MouseEnter);
                if (_btnEyeDropper != null)
                {
                    _btnEyeDropper.MouseUp -= value_1;
                    _btnEyeDropper.MouseDown -= value_2;
                    _btnEyeDropper.MouseMove -= value_3;
                    _btnEyeDropper.MouseLeave -= value_4;
                    _btnEyeDropper.MouseEnter -= value_5;
                }
                _btnEyeDropper = value;
                if (_btnEyeDropper != null)
                {
                    _btnEyeDropper.MouseUp += value_1;
                    _btnEyeDropper.MouseDown += value_2;
                    _btnEyeDropper.MouseMove += value_3;
                    _btnEyeDropper.MouseLeave += value_4;
                    _btnEyeDropper.MouseEnter += value_5;
                }
            }
        }

        internal virtual Panel pnlPalette
        {
            get
            {
                return _pnlPalette;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _pnlPalette = value;
            }
        }

        /// <summary>
        /// InitializeComponent sets DrawMode to OwnerDrawFixed, so the items are painted only by
        /// cmbSysColors_DrawItem, which this setter attaches.
        /// </summary>
        internal virtual ComboBox cmbSysColors
        {
            get
            {
                return _cmbSysColors;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler value_1 = new EventHandler(cmbSysColors_SelectedIndexChanged);
                DrawItemEventHandler value_2 = new DrawItemEventHandler(cmbSysColors_DrawItem);
                if (_cmbSysColors != null)
                {
                    _cmbSysColors.SelectedIndexChanged -= value_1;
                    _cmbSysColors.DrawItem -= value_2;
                }

                _cmbSysColors = value;
                if (_cmbSysColors != null)
                {
                    _cmbSysColors.SelectedIndexChanged += value_1;
                    _cmbSysColors.DrawItem += value_2;
                }
            }
        }

        /// <summary>
        /// Import, export and default-palette buttons wire their Click handlers here;
        /// InitializeComponent creates all three disabled and hidden.
        /// </summary>
        internal virtual Button btnImportPalette
        {
            get
            {
                return _btnImportPalette;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler value_1 = new EventHandler(btnImportPalette_Click);
                if (_btnImportPalette != null)
                {
                    _btnImportPalette.Click -= value_1;
                }

                _btnImportPalette = value;
                if (_btnImportPalette != null)
                {
                    _btnImportPalette.Click += value_1;
                }
            }
        }

        internal virtual Button btnExportPalette
        {
            get
            {
                return _btnExportPalette;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler value_1 = new EventHandler(btnExportPalette_Click);
                if (_btnExportPalette != null)
                {
                    _btnExportPalette.Click -= value_1;
                }

                _btnExportPalette = value;
                if (_btnExportPalette != null)
                {
                    _btnExportPalette.Click += value_1;
                }
            }
        }

        internal virtual Label lblPalette
        {
            get
            {
                return _lblPalette;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _lblPalette = value;
            }
        }

        internal virtual Button btnDefaultPalette
        {
            get
            {
                return _btnDefaultPalette;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler value_1 = new EventHandler(btnDefaultPalette_Click);
                if (_btnDefaultPalette != null)
                {
                    _btnDefaultPalette.Click -= value_1;
                }

                _btnDefaultPalette = value;
                if (_btnDefaultPalette != null)
                {
                    _btnDefaultPalette.Click += value_1;
                }
            }
        }

        internal virtual Panel pnlCol1
        {
            get
            {
                return _pnlCol1;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _pnlCol1 = value;
            }
        }

        /// <summary>
        /// Builds the fixed 389x303 layout. The 22 swatches are 15x15 panels in two rows of eleven
        /// inside pnlPalette: pnlCol1-11 at y 2, pnlCol12-22 at y 17, x from 5 to 155 in steps of
        /// 15. Each bar is a 100x11 panel at x 235 beside its numeric box at x 337. nudH stops at
        /// 359 and the alpha and RGB boxes at 255, while nudS and nudV keep the NumericUpDown
        /// default range of 0 to 100, matching percentages. The constructors afterwards replace
        /// control texts through the language lookup.
        /// </summary>
        private void InitializeComponent()
        {
            pnlCol22 = new Panel();
            pnlCol11 = new Panel();
            pnlCol21 = new Panel();
            pnlCol10 = new Panel();
            pnlCol20 = new Panel();
            pnlCol9 = new Panel();
            pnlCol19 = new Panel();
            pnlCol8 = new Panel();
            pnlCol18 = new Panel();
            pnlCol7 = new Panel();
            pnlCol17 = new Panel();
            pnlCol6 = new Panel();
            pnlCol16 = new Panel();
            pnlCol5 = new Panel();
            pnlCol15 = new Panel();
            pnlCol4 = new Panel();
            pnlCol14 = new Panel();
            pnlCol3 = new Panel();
            pnlCol13 = new Panel();
            pnlCol2 = new Panel();
            pnlCol12 = new Panel();
            pnlCol1 = new Panel();
            lblV = new Label();
            lblS = new Label();
            lblH = new Label();
            lblHSV = new Label();
            pnlH = new Panel();
            pnlS = new Panel();
            pnlV = new Panel();
            nudH = new NumericUpDown();
            nudV = new NumericUpDown();
            nudS = new NumericUpDown();
            lblB = new Label();
            lblG = new Label();
            lblR = new Label();
            lblA = new Label();
            lblRGB = new Label();
            lblAlpha = new Label();
            pnlR = new Panel();
            pnlG = new Panel();
            pnlA = new Panel();
            pnlB = new Panel();
            nudA = new NumericUpDown();
            nudR = new NumericUpDown();
            nudB = new NumericUpDown();
            nudG = new NumericUpDown();
            pnlSelectedColor = new Panel();
            pnlColorCircle = new Panel();
            pnlPalette = new Panel();
            btnDefaultPalette = new Button();
            btnImportPalette = new Button();
            btnExportPalette = new Button();
            cmbSysColors = new ComboBox();
            lblPalette = new Label();
            btnEyeDropper = new Button();
            btnCancel = new Button();
            btnOK = new Button();
            ((System.ComponentModel.ISupportInitialize)(nudH)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(nudV)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(nudS)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(nudA)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(nudR)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(nudB)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(nudG)).BeginInit();
            pnlPalette.SuspendLayout();
            SuspendLayout();
            // 
            // pnlCol22
            // 
            pnlCol22.Location = new Point(155, 17);
            pnlCol22.Name = "pnlCol22";
            pnlCol22.Size = new Size(15, 15);
            pnlCol22.TabIndex = 12;
            // 
            // pnlCol11
            // 
            pnlCol11.Location = new Point(155, 2);
            pnlCol11.Name = "pnlCol11";
            pnlCol11.Size = new Size(15, 15);
            pnlCol11.TabIndex = 1;
            // 
            // pnlCol21
            // 
            pnlCol21.Location = new Point(140, 17);
            pnlCol21.Name = "pnlCol21";
            pnlCol21.Size = new Size(15, 15);
            pnlCol21.TabIndex = 19;
            // 
            // pnlCol10
            // 
            pnlCol10.Location = new Point(140, 2);
            pnlCol10.Name = "pnlCol10";
            pnlCol10.Size = new Size(15, 15);
            pnlCol10.TabIndex = 8;
            // 
            // pnlCol20
            // 
            pnlCol20.Location = new Point(125, 17);
            pnlCol20.Name = "pnlCol20";
            pnlCol20.Size = new Size(15, 15);
            pnlCol20.TabIndex = 18;
            // 
            // pnlCol9
            // 
            pnlCol9.Location = new Point(125, 2);
            pnlCol9.Name = "pnlCol9";
            pnlCol9.Size = new Size(15, 15);
            pnlCol9.TabIndex = 7;
            // 
            // pnlCol19
            // 
            pnlCol19.Location = new Point(110, 17);
            pnlCol19.Name = "pnlCol19";
            pnlCol19.Size = new Size(15, 15);
            pnlCol19.TabIndex = 17;
            // 
            // pnlCol8
            // 
            pnlCol8.Location = new Point(110, 2);
            pnlCol8.Name = "pnlCol8";
            pnlCol8.Size = new Size(15, 15);
            pnlCol8.TabIndex = 6;
            // 
            // pnlCol18
            // 
            pnlCol18.Location = new Point(95, 17);
            pnlCol18.Name = "pnlCol18";
            pnlCol18.Size = new Size(15, 15);
            pnlCol18.TabIndex = 16;
            // 
            // pnlCol7
            // 
            pnlCol7.Location = new Point(95, 2);
            pnlCol7.Name = "pnlCol7";
            pnlCol7.Size = new Size(15, 15);
            pnlCol7.TabIndex = 5;
            // 
            // pnlCol17
            // 
            pnlCol17.Location = new Point(80, 17);
            pnlCol17.Name = "pnlCol17";
            pnlCol17.Size = new Size(15, 15);
            pnlCol17.TabIndex = 10;
            // 
            // pnlCol6
            // 
            pnlCol6.Location = new Point(80, 2);
            pnlCol6.Name = "pnlCol6";
            pnlCol6.Size = new Size(15, 15);
            pnlCol6.TabIndex = 1;
            // 
            // pnlCol16
            // 
            pnlCol16.Location = new Point(65, 17);
            pnlCol16.Name = "pnlCol16";
            pnlCol16.Size = new Size(15, 15);
            pnlCol16.TabIndex = 15;
            // 
            // pnlCol5
            // 
            pnlCol5.Location = new Point(65, 2);
            pnlCol5.Name = "pnlCol5";
            pnlCol5.Size = new Size(15, 15);
            pnlCol5.TabIndex = 4;
            // 
            // pnlCol15
            // 
            pnlCol15.Location = new Point(50, 17);
            pnlCol15.Name = "pnlCol15";
            pnlCol15.Size = new Size(15, 15);
            pnlCol15.TabIndex = 14;
            // 
            // pnlCol4
            // 
            pnlCol4.Location = new Point(50, 2);
            pnlCol4.Name = "pnlCol4";
            pnlCol4.Size = new Size(15, 15);
            pnlCol4.TabIndex = 3;
            // 
            // pnlCol14
            // 
            pnlCol14.Location = new Point(35, 17);
            pnlCol14.Name = "pnlCol14";
            pnlCol14.Size = new Size(15, 15);
            pnlCol14.TabIndex = 13;
            // 
            // pnlCol3
            // 
            pnlCol3.Location = new Point(35, 2);
            pnlCol3.Name = "pnlCol3";
            pnlCol3.Size = new Size(15, 15);
            pnlCol3.TabIndex = 2;
            // 
            // pnlCol13
            // 
            pnlCol13.Location = new Point(20, 17);
            pnlCol13.Name = "pnlCol13";
            pnlCol13.Size = new Size(15, 15);
            pnlCol13.TabIndex = 11;
            // 
            // pnlCol2
            // 
            pnlCol2.Location = new Point(20, 2);
            pnlCol2.Name = "pnlCol2";
            pnlCol2.Size = new Size(15, 15);
            pnlCol2.TabIndex = 1;
            // 
            // pnlCol12
            // 
            pnlCol12.Location = new Point(5, 17);
            pnlCol12.Name = "pnlCol12";
            pnlCol12.Size = new Size(15, 15);
            pnlCol12.TabIndex = 9;
            // 
            // pnlCol1
            // 
            pnlCol1.Location = new Point(5, 2);
            pnlCol1.Name = "pnlCol1";
            pnlCol1.Size = new Size(15, 15);
            pnlCol1.TabIndex = 0;
            // 
            // lblV
            // 
            lblV.ForeColor = System.Drawing.SystemColors.ControlText;
            lblV.Location = new Point(208, 235);
            lblV.Name = "lblV";
            lblV.Size = new Size(23, 20);
            lblV.TabIndex = 59;
            lblV.Text = "V:";
            lblV.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            // 
            // lblS
            // 
            lblS.ForeColor = System.Drawing.SystemColors.ControlText;
            lblS.Location = new Point(208, 209);
            lblS.Name = "lblS";
            lblS.Size = new Size(23, 20);
            lblS.TabIndex = 58;
            lblS.Text = "S:";
            lblS.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            // 
            // lblH
            // 
            lblH.BackColor = System.Drawing.Color.FromArgb(222, 222, 222);
            lblH.ForeColor = System.Drawing.SystemColors.ControlText;
            lblH.Location = new Point(208, 183);
            lblH.Name = "lblH";
            lblH.Size = new Size(23, 20);
            lblH.TabIndex = 57;
            lblH.Text = "H:";
            lblH.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            // 
            // lblHSV
            // 
            lblHSV.AutoSize = true;
            lblHSV.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25f, System.Drawing.FontStyle.Underline, System.Drawing.GraphicsUnit.Point,  0);
            lblHSV.Location = new Point(208, 167);
            lblHSV.Name = "lblHSV";
            lblHSV.Size = new Size(33, 13);
            lblHSV.TabIndex = 56;
            lblHSV.Text = "*HSV";
            // 
            // pnlH
            // 
            pnlH.Location = new Point(235, 189);
            pnlH.Name = "pnlH";
            pnlH.Size = new Size(100, 11);
            pnlH.TabIndex = 51;
            // 
            // pnlS
            // 
            pnlS.Location = new Point(235, 214);
            pnlS.Name = "pnlS";
            pnlS.Size = new Size(100, 11);
            pnlS.TabIndex = 50;
            // 
            // pnlV
            // 
            pnlV.Location = new Point(235, 239);
            pnlV.Name = "pnlV";
            pnlV.Size = new Size(100, 11);
            pnlV.TabIndex = 52;
            // 
            // nudH
            // 
            nudH.ForeColor = System.Drawing.SystemColors.WindowText;
            nudH.Location = new Point(337, 183);
            nudH.Maximum = new decimal(new int[] {
            359,
            0,
            0,
            0});
            nudH.Name = "nudH";
            nudH.Size = new Size(44, 20);
            nudH.TabIndex = 53;
            nudH.TextAlign = System.Windows.Forms.HorizontalAlignment.Center;
            // 
            // nudV
            // 
            nudV.ForeColor = System.Drawing.SystemColors.WindowText;
            nudV.Location = new Point(337, 235);
            nudV.Name = "nudV";
            nudV.Size = new Size(44, 20);
            nudV.TabIndex = 55;
            nudV.TextAlign = System.Windows.Forms.HorizontalAlignment.Center;
            // 
            // nudS
            // 
            nudS.ForeColor = System.Drawing.SystemColors.WindowText;
            nudS.Location = new Point(337, 209);
            nudS.Name = "nudS";
            nudS.Size = new Size(44, 20);
            nudS.TabIndex = 54;
            nudS.TextAlign = System.Windows.Forms.HorizontalAlignment.Center;
            // 
            // lblB
            // 
            lblB.ForeColor = System.Drawing.Color.Blue;
            lblB.Location = new Point(208, 136);
            lblB.Name = "lblB";
            lblB.Size = new Size(23, 20);
            lblB.TabIndex = 48;
            lblB.Text = "B:";
            lblB.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            // 
            // lblG
            // 
            lblG.ForeColor = System.Drawing.Color.Green;
            lblG.Location = new Point(208, 110);
            lblG.Name = "lblG";
            lblG.Size = new Size(23, 20);
            lblG.TabIndex = 47;
            lblG.Text = "G:";
            lblG.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            // 
            // lblR
            // 
            lblR.BackColor = System.Drawing.Color.FromArgb(222, 222, 222);
            lblR.ForeColor = System.Drawing.Color.Red;
            lblR.Location = new Point(208, 84);
            lblR.Name = "lblR";
            lblR.Size = new Size(23, 20);
            lblR.TabIndex = 46;
            lblR.Text = "R:";
            lblR.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            // 
            // lblA
            // 
            lblA.Location = new Point(208, 36);
            lblA.Name = "lblA";
            lblA.Size = new Size(23, 20);
            lblA.TabIndex = 45;
            lblA.Text = "A:";
            lblA.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            // 
            // lblRGB
            // 
            lblRGB.AutoSize = true;
            lblRGB.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25f, System.Drawing.FontStyle.Underline, System.Drawing.GraphicsUnit.Point,  0);
            lblRGB.Location = new Point(208, 68);
            lblRGB.Name = "lblRGB";
            lblRGB.Size = new Size(34, 13);
            lblRGB.TabIndex = 44;
            lblRGB.Text = "*RGB";
            // 
            // lblAlpha
            // 
            lblAlpha.AutoSize = true;
            lblAlpha.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25f, System.Drawing.FontStyle.Underline, System.Drawing.GraphicsUnit.Point,  0);
            lblAlpha.Location = new Point(208, 20);
            lblAlpha.Name = "lblAlpha";
            lblAlpha.Size = new Size(47, 13);
            lblAlpha.TabIndex = 43;
            lblAlpha.Text = "*Opacity";
            // 
            // pnlR
            // 
            pnlR.Location = new Point(235, 90);
            pnlR.Name = "pnlR";
            pnlR.Size = new Size(100, 11);
            pnlR.TabIndex = 35;
            // 
            // pnlG
            // 
            pnlG.Location = new Point(235, 115);
            pnlG.Name = "pnlG";
            pnlG.Size = new Size(100, 11);
            pnlG.TabIndex = 34;
            // 
            // pnlA
            // 
            pnlA.Location = new Point(235, 40);
            pnlA.Name = "pnlA";
            pnlA.Size = new Size(100, 11);
            pnlA.TabIndex = 33;
            // 
            // pnlB
            // 
            pnlB.Location = new Point(235, 140);
            pnlB.Name = "pnlB";
            pnlB.Size = new Size(100, 11);
            pnlB.TabIndex = 36;
            // 
            // nudA
            // 
            nudA.Location = new Point(337, 36);
            nudA.Maximum = new decimal(new int[] {
            255,
            0,
            0,
            0});
            nudA.Name = "nudA";
            nudA.Size = new Size(44, 20);
            nudA.TabIndex = 37;
            nudA.TextAlign = System.Windows.Forms.HorizontalAlignment.Center;
            // 
            // nudR
            // 
            nudR.ForeColor = System.Drawing.Color.Red;
            nudR.Location = new Point(337, 84);
            nudR.Maximum = new decimal(new int[] {
            255,
            0,
            0,
            0});
            nudR.Name = "nudR";
            nudR.Size = new Size(44, 20);
            nudR.TabIndex = 38;
            nudR.TextAlign = System.Windows.Forms.HorizontalAlignment.Center;
            // 
            // nudB
            // 
            nudB.ForeColor = System.Drawing.Color.Blue;
            nudB.Location = new Point(337, 136);
            nudB.Maximum = new decimal(new int[] {
            255,
            0,
            0,
            0});
            nudB.Name = "nudB";
            nudB.Size = new Size(44, 20);
            nudB.TabIndex = 40;
            nudB.TextAlign = System.Windows.Forms.HorizontalAlignment.Center;
            // 
            // nudG
            // 
            nudG.ForeColor = System.Drawing.Color.Green;
            nudG.Location = new Point(337, 110);
            nudG.Maximum = new decimal(new int[] {
            255,
            0,
            0,
            0});
            nudG.Name = "nudG";
            nudG.Size = new Size(44, 20);
            nudG.TabIndex = 39;
            nudG.TextAlign = System.Windows.Forms.HorizontalAlignment.Center;
            // 
            // pnlSelectedColor
            // 
            pnlSelectedColor.Location = new Point(7, 6);
            pnlSelectedColor.Name = "pnlSelectedColor";
            pnlSelectedColor.Size = new Size(32, 32);
            pnlSelectedColor.TabIndex = 42;
            // 
            // pnlColorCircle
            // 
            pnlColorCircle.Location = new Point(28, 28);
            pnlColorCircle.Name = "pnlColorCircle";
            pnlColorCircle.Size = new Size(150, 150);
            pnlColorCircle.TabIndex = 41;
            // 
            // pnlPalette
            // 
            pnlPalette.Controls.Add(btnDefaultPalette);
            pnlPalette.Controls.Add(btnImportPalette);
            pnlPalette.Controls.Add(btnExportPalette);
            pnlPalette.Controls.Add(pnlCol1);
            pnlPalette.Controls.Add(pnlCol12);
            pnlPalette.Controls.Add(pnlCol2);
            pnlPalette.Controls.Add(pnlCol13);
            pnlPalette.Controls.Add(pnlCol3);
            pnlPalette.Controls.Add(pnlCol14);
            pnlPalette.Controls.Add(pnlCol4);
            pnlPalette.Controls.Add(pnlCol15);
            pnlPalette.Controls.Add(pnlCol5);
            pnlPalette.Controls.Add(pnlCol16);
            pnlPalette.Controls.Add(pnlCol6);
            pnlPalette.Controls.Add(pnlCol22);
            pnlPalette.Controls.Add(pnlCol17);
            pnlPalette.Controls.Add(pnlCol11);
            pnlPalette.Controls.Add(pnlCol7);
            pnlPalette.Controls.Add(pnlCol21);
            pnlPalette.Controls.Add(pnlCol18);
            pnlPalette.Controls.Add(pnlCol10);
            pnlPalette.Controls.Add(pnlCol8);
            pnlPalette.Controls.Add(pnlCol20);
            pnlPalette.Controls.Add(pnlCol19);
            pnlPalette.Controls.Add(pnlCol9);
            pnlPalette.Location = new Point(7, 195);
            pnlPalette.Name = "pnlPalette";
            pnlPalette.Size = new Size(184, 60);
            pnlPalette.TabIndex = 64;
            // 
            // btnDefaultPalette
            // 
            btnDefaultPalette.Enabled = false;
            btnDefaultPalette.Location = new Point(120, 35);
            btnDefaultPalette.Name = "btnDefaultPalette";
            btnDefaultPalette.Size = new Size(51, 20);
            btnDefaultPalette.TabIndex = 66;
            btnDefaultPalette.Text = "*DefaultColorPalette";
            btnDefaultPalette.UseVisualStyleBackColor = true;
            btnDefaultPalette.Visible = false;
            // 
            // btnImportPalette
            // 
            btnImportPalette.Enabled = false;
            btnImportPalette.Location = new Point(6, 35);
            btnImportPalette.Name = "btnImportPalette";
            btnImportPalette.Size = new Size(51, 20);
            btnImportPalette.TabIndex = 65;
            btnImportPalette.Text = "*ImportColorPalette";
            btnImportPalette.UseVisualStyleBackColor = true;
            btnImportPalette.Visible = false;
            // 
            // btnExportPalette
            // 
            btnExportPalette.Enabled = false;
            btnExportPalette.Location = new Point(63, 35);
            btnExportPalette.Name = "btnExportPalette";
            btnExportPalette.Size = new Size(51, 20);
            btnExportPalette.TabIndex = 64;
            btnExportPalette.Text = "*ExportColorPalette";
            btnExportPalette.UseVisualStyleBackColor = true;
            btnExportPalette.Visible = false;
            // 
            // cmbSysColors
            // 
            cmbSysColors.DrawMode = DrawMode.OwnerDrawFixed;
            cmbSysColors.DropDownHeight = 500;
            cmbSysColors.DropDownStyle = ComboBoxStyle.DropDownList;
            cmbSysColors.DropDownWidth = 128;
            cmbSysColors.FormattingEnabled = true;
            cmbSysColors.IntegralHeight = false;
            cmbSysColors.Location = new Point(63, 6);
            cmbSysColors.Name = "cmbSysColors";
            cmbSysColors.Size = new Size(128, 21);
            cmbSysColors.TabIndex = 20;
            // 
            // lblPalette
            // 
            lblPalette.AutoSize = true;
            lblPalette.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25f, System.Drawing.FontStyle.Underline, System.Drawing.GraphicsUnit.Point,  0);
            lblPalette.Location = new Point(4, 178);
            lblPalette.Name = "lblPalette";
            lblPalette.Size = new Size(40, 13);
            lblPalette.TabIndex = 65;
            lblPalette.Text = "Palette";
            // 
            // btnEyeDropper
            // 
            btnEyeDropper.FlatAppearance.BorderSize = 0;
            btnEyeDropper.FlatAppearance.MouseDownBackColor = System.Drawing.SystemColors.Control;
            btnEyeDropper.FlatAppearance.MouseOverBackColor = System.Drawing.SystemColors.Control;
            btnEyeDropper.FlatStyle = FlatStyle.Flat;
            btnEyeDropper.Image = My.Resources.Resources._20x20_Pipette;
            btnEyeDropper.Location = new Point(41, 6);
            btnEyeDropper.Name = "btnEyeDropper";
            btnEyeDropper.Size = new Size(20, 21);
            btnEyeDropper.TabIndex = 63;
            btnEyeDropper.UseVisualStyleBackColor = true;
            // 
            // btnCancel
            // 
            btnCancel.DialogResult = DialogResult.Cancel;
            btnCancel.Image = My.Resources.Resources._24_em_cross;
            btnCancel.Location = new Point(273, 268);
            btnCancel.Name = "btnCancel";
            btnCancel.Size = new Size(108, 29);
            btnCancel.TabIndex = 62;
            btnCancel.Text = "*btnCancel";
            btnCancel.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
            btnCancel.TextImageRelation = TextImageRelation.ImageBeforeText;
            btnCancel.UseVisualStyleBackColor = true;
            // 
            // btnOK
            // 
            btnOK.DialogResult = DialogResult.OK;
            btnOK.Image = My.Resources.Resources.btnOK_24;
            btnOK.Location = new Point(159, 268);
            btnOK.Name = "btnOK";
            btnOK.Size = new Size(108, 29);
            btnOK.TabIndex = 61;
            btnOK.Text = "*btnOK";
            btnOK.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
            btnOK.TextImageRelation = TextImageRelation.ImageBeforeText;
            btnOK.UseVisualStyleBackColor = true;
            // 
            // CustomColorEditor
            // 
            BackColor = System.Drawing.Color.FromArgb(222, 222, 222);
            Controls.Add(cmbSysColors);
            Controls.Add(lblPalette);
            Controls.Add(pnlPalette);
            Controls.Add(btnEyeDropper);
            Controls.Add(pnlColorCircle);
            Controls.Add(btnCancel);
            Controls.Add(btnOK);
            Controls.Add(lblV);
            Controls.Add(lblS);
            Controls.Add(lblH);
            Controls.Add(lblHSV);
            Controls.Add(pnlH);
            Controls.Add(pnlS);
            Controls.Add(pnlV);
            Controls.Add(nudH);
            Controls.Add(nudV);
            Controls.Add(nudS);
            Controls.Add(lblB);
            Controls.Add(lblG);
            Controls.Add(lblR);
            Controls.Add(lblA);
            Controls.Add(lblRGB);
            Controls.Add(lblAlpha);
            Controls.Add(pnlR);
            Controls.Add(pnlG);
            Controls.Add(pnlA);
            Controls.Add(pnlB);
            Controls.Add(nudA);
            Controls.Add(nudR);
            Controls.Add(nudB);
            Controls.Add(nudG);
            Controls.Add(pnlSelectedColor);
            Name = "CustomColorEditor";
            Size = new Size(389, 303);
            ((System.ComponentModel.ISupportInitialize)(nudH)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(nudV)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(nudS)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(nudA)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(nudR)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(nudB)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(nudG)).EndInit();
            pnlPalette.ResumeLayout(false);
            ResumeLayout(false);
            PerformLayout();

        }

        /// <summary>
        /// Gets or sets the selected color.
        /// </summary>
        /// <value>The selected color.</value>
        /// <returns>The selected color.</returns>
        public Color SelectedColor
        {
            // When alpha is disabled the getter forces opacity to 255, so callers get an opaque
            // color regardless of what _selectedColor holds.
            get
            {
                if (_alphaEnabled)
                {
                    return _selectedColor;
                }
                else
                {
                    return Color.FromArgb(255, _selectedColor);
                }
            }
            // The setter only replaces _selectedColor; it leaves the channel fields, the HSV
            // fields and the numeric boxes untouched, and btnOK_Click later overwrites
            // _selectedColor from the channels.
            set
            {
                if (_alphaEnabled)
                {
                    // Color equality also compares whether a color is named or known, so Color.Red
                    // and Color.FromArgb(255, 0, 0) count as different and the assignment still
                    // happens.
                    if (value != _selectedColor)
                {
                        _selectedColor = value;
                    }
                }
                else
                {
                    // The comparison uses the incoming value, so a translucent value whose opaque
                    // form equals the stored color is still reassigned, to the same opaque result.
                    if (value != _selectedColor)
                {
                        // Only alpha is replaced; R, G and B are taken from value.
                        _selectedColor = Color.FromArgb(255, value);
                    }
                }
            }
        }

        /// <summary>
        /// Gets the dialog result.
        /// </summary>
        /// <value>The dialog result.</value>
        /// <returns>Result from the dialog OK or Cancel.</returns>
        public DialogResult DialogResult
        {
            // Holds DialogResult.None, the enum's zero value, until btnOK_Click or btnCancel_Click
            // sets it.
            get
            {
                return _dialogResult;
            }
        }

        /// <summary>
        /// Builds the editor around an initial Color. The service may be null, in which case OK and
        /// Cancel still record a result but close nothing. With alpha false the color is made
        /// opaque and the opacity box disabled.
        /// </summary>
        public CustomColorEditor(Color selectedColor, IWindowsFormsEditorService service, bool alpha=true)
        {
            //Essential for application help
            this.HelpRequested += CustomColorEditor_HelpRequested;
            // Handlers on the control itself drive every drag on the wheel and the bars; they are
            // attached before InitializeComponent creates the child controls.
            this.MouseUp += CustomColorDialog_MouseUp;
            this.MouseDown += CustomColorDialog_MouseDown;
            this.MouseMove += CustomColorDialog_MouseMove;

            // This call is required by the Windows Form Designer.
            InitializeComponent();

            // Add any initialization after the InitializeComponent() call.
            SetStyle(ControlStyles.AllPaintingInWmPaint, true);
            // User painting with double buffering, all done in WM_PAINT, avoids flicker when the
            // mouse handlers call Invalidate on every move.
            SetStyle(ControlStyles.UserPaint, true);
            SetStyle(ControlStyles.DoubleBuffer, true);
            // Translation walks two levels, each direct child and that child's own children, which
            // covers the buttons and swatches inside pnlPalette but nothing nested deeper.
            foreach (Control c in this.Controls)
            {
                c.Text = GlobalFile.Language.GetString(c.Text);
                foreach (Control b in c.Controls)
                    b.Text = GlobalFile.Language.GetString(b.Text);
            }
            _service = service;
            _alphaEnabled = alpha;
            // With alpha enabled the incoming alpha is kept in _Alpha and shown later by nudA.
            if (_alphaEnabled)
            {
                _selectedColor = selectedColor;
                _Alpha = _selectedColor.A;
            }
            else
            {
                // FromArgb(255, color) keeps R, G and B and replaces only the alpha.
                _selectedColor = Color.FromArgb(255, selectedColor);
                _Alpha = 255;
                // Besides this disabled box, MouseDown ignores the opacity bar when alpha is off,
                // so _Alpha stays 255 through drags and typing.
                nudA.Enabled = false;
            }
                
            // Both models must be filled before Init runs: channels first, then H, S and V derived
            // from them. Example: (255, 128, 0) gives H 30, S 100, V 100.
            _Red = _selectedColor.R;
            _Green = _selectedColor.G;
            _Blue = _selectedColor.B;
            GetHSVFromRGB(_Red, _Green, _Blue);
            Init();
        }

        /// <summary>
        /// Same sequence as the Color overload, starting from a CustomColor converted by
        /// ToColor(false).
        /// </summary>
        public CustomColorEditor(CustomColor selectedColor, IWindowsFormsEditorService service, bool alpha = true)
        {
            //Essential for application help
            this.HelpRequested += CustomColorEditor_HelpRequested;
            this.MouseUp += CustomColorDialog_MouseUp;
            this.MouseDown += CustomColorDialog_MouseDown;
            this.MouseMove += CustomColorDialog_MouseMove;

            // This call is required by the Windows Form Designer.
            InitializeComponent();

            // Add any initialization after the InitializeComponent() call.
            SetStyle(ControlStyles.AllPaintingInWmPaint, true);
            SetStyle(ControlStyles.UserPaint, true);
            SetStyle(ControlStyles.DoubleBuffer, true);
            foreach (Control c in this.Controls)
            {
                c.Text = GlobalFile.Language.GetString(c.Text);
                foreach (Control b in c.Controls)
                    b.Text = GlobalFile.Language.GetString(b.Text);
            }
            _service = service;
            _alphaEnabled = alpha;
            if (_alphaEnabled)
            {
                _selectedColor = selectedColor.ToColor(false);
                _Alpha = _selectedColor.A;
            }
            else
            {
                _selectedColor = Color.FromArgb(255, selectedColor.ToColor(false));
                _Alpha = 255;
                nudA.Enabled = false;
            }

            _Red = _selectedColor.R;
            _Green = _selectedColor.G;
            _Blue = _selectedColor.B;
            GetHSVFromRGB(_Red, _Green, _Blue);
            Init();
        }

        /// <summary>
        /// Releases the cached bitmaps and hit-test regions and drops the editor service. Each
        /// field is disposed only if present and then nulled, so a repeated call finds nothing
        /// left; any exception in this cleanup is swallowed so base.Dispose still runs.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            //releases resources and performs other cleanup operations before the System.Windows.Forms.UserControl is removed from memory
            try
            {
                if (_ColorWheelBMP != null)
                {
                    _ColorWheelBMP.Dispose();
                    _ColorWheelBMP = null;
                }
                if (_texturedBMP != null)
                {
                    _texturedBMP.Dispose();
                    _texturedBMP = null;
                }
                if (_linearGradientBMP != null)
                {
                    _linearGradientBMP.Dispose();
                    _linearGradientBMP = null;
                }
                if (_circleRegion != null)
                {
                    _circleRegion.Dispose();
                    _circleRegion = null;
                }
                if (_AlphaRegion != null)
                {
                    _AlphaRegion.Dispose();
                    _AlphaRegion = null;
                }
                if (_RedRegion != null)
                {
                    _RedRegion.Dispose();
                    _RedRegion = null;
                }
                if (_GreenRegion != null)
                {
                    _GreenRegion.Dispose();
                    _GreenRegion = null;
                }
                if (_BlueRegion != null)
                {
                    _BlueRegion.Dispose();
                    _BlueRegion = null;
                }
                if (_HRegion != null)
                {
                    _HRegion.Dispose();
                    _HRegion = null;
                }
                if (_SRegion != null)
                {
                    _SRegion.Dispose();
                    _SRegion = null;
                }
                if (_VRegion != null)
                {
                    _VRegion.Dispose();
                    _VRegion = null;
                }
                // After this, OK and Cancel skip CloseDropDown because _service is null.
                _service = null;
            }
            catch (Exception)
            {
            }
            base.Dispose(disposing);
        }

        /// <summary>
        /// Returns 1536 fully saturated, full-value colors walking round the hue circle. The hue is
        /// an integer division of i*360 by 1536, so it moves in whole degrees: i = 768 gives 180,
        /// and i = 1535 gives 552600 / 1536, truncated to 359.
        /// </summary>
        private Color[] GetColors()
        {
            Color[] ColorArray = new Color[COLOR_COUNT];
            int i = 0;
            do
            {
                // The checked context makes an out-of-range cast throw OverflowException; with i
                // below 1536 the product stays far below int.MaxValue.
                ColorArray[i] = RGBColorFromHSV(checked((int)Math.Round(i * 360d) / COLOR_COUNT), 100, 100);
                i = checked(i + 1);
            }
            while (i <= (COLOR_COUNT - 1));
            return ColorArray;
        }

        /// <summary>
        /// Get points along a circle
        /// </summary>
        /// <param name="radius">radius in degrees of the circle</param>
        /// <param name="centerPoint">center point of the circle</param>
        /// <returns>all points on the circle for each couleur 
        /// on the wheel</returns>
        private Point[] GetPoints(double radius, Point centerPoint)
        {
            // Returns 1536 points on a circle of the given radius around centerPoint, one per hue
            // step.
            Point[] points = new Point[COLOR_COUNT];
            int i = 0;
            do
            {
                // Unlike GetColors, the angle keeps its fraction because the divisor 1536d is a
                // double, so i = 1 gives 0.234375 degrees.
                points[i] = GetPoint(checked((int)Math.Round(i * 360d) / 1536d), radius, centerPoint);
                i = checked(i + 1);
            }
            while (i <= (COLOR_COUNT - 1));
            return points;
        }

        /// <summary>
        /// Get point on a circle
        /// </summary>
        /// <param name="degrees">angle in degrees</param>
        /// <param name="radius">circle radius</param>
        /// <param name="centerPoint">center point of the circle</param>
        /// <returns>Point</returns>
        private Point GetPoint(double degrees, double radius, Point centerPoint)
        {
            // Angles grow counter-clockwise from the positive x axis. The cosine offset is added
            // to the centre's X but the sine offset is subtracted from its Y, because screen Y
            // grows downwards. Example: 90 degrees, radius 50, centre (75, 75) gives (75, 25),
            // straight above the centre.
            double radianAngle = degrees / DEGREES_PER_RADIAN;
            // Math.Floor rounds each offset toward negative infinity before it is added, so an
            // offset of -0.4 becomes -1 rather than 0.
            return checked(new Point(
                (int)Math.Round(centerPoint.X + Math.Floor(radius * Math.Cos(radianAngle))),
                (int)Math.Round(centerPoint.Y - Math.Floor(radius * Math.Sin(radianAngle)))));
        }

        /// <summary>
        /// Maps the current H and S onto the wheel: hue is the angle and saturation the fraction of
        /// _circleRadius. Example: H 0, S 50 and a radius of 70 give a point 35 pixels right of
        /// _circleCenter. V plays no part.
        /// </summary>
        private Point GetColorCirclePointFromHSV()
        {
            return GetPoint(_H, _S / 100.0d * _circleRadius, _circleCenter);
        }


        /// <summary>
        /// Get H of HSV from RGB values
        /// </summary>
        /// <param name="Red">current Red value</param>
        /// <param name="Green">current Green value</param>
        /// <param name="Blue">current Blue value</param>
        /// <remarks>
        /// Sets global variables for H, S and V
        /// </remarks>
        private void GetHSVFromRGB(byte Red, byte Green, byte Blue)
        {
            //The coloridentifiers are calulated in here
            //Formular 1
            decimal r = decimal.Divide(new decimal(Red), new decimal(255));
            // Each channel is scaled to 0..1 as a decimal, like r above. The equality tests
            // against max below compare values computed the same way, so they are exact.
            decimal g = decimal.Divide(new decimal(Green), new decimal(255));
            decimal b = decimal.Divide(new decimal(Blue), new decimal(255));
            // min and max are the smallest and largest scaled channels; delta, their spread, is
            // zero for any grey.
            decimal min = Math.Min(Math.Min(r, g), b);
            decimal max = Math.Max(Math.Max(r, g), b);
            // Value is just the largest channel: (255, 128, 0) gives v = 1, so _V becomes 100.
            decimal v = max;
            decimal delta = Decimal.Subtract(max, min);
            decimal s, h;
            // Black (max 0) and every grey (delta 0) get hue 0 and saturation 0, which also keeps
            // delta and max out of the divisions below.
            if ((decimal.Compare(max, decimal.Zero) == 0 | decimal.Compare(delta, decimal.Zero) == 0))
            {
                //h = undefined
                s = decimal.Zero;
                h = decimal.Zero;
            }
            else
            {
                //Formular 2
                s = decimal.Divide(delta, max);
                //Formular 3
                if (decimal.Compare(r, max) == 0)
                    h = decimal.Divide(Decimal.Subtract(g, b), delta);
                else if (decimal.Compare(g, max) == 0)
                    h = Decimal.Add(new decimal(2), Decimal.Divide(decimal.Subtract(b, r), delta));
                else
                    h = Decimal.Add(new decimal(4),
                                    Decimal.Divide(decimal.Subtract(r, g), delta));
            }

            //Formular 4
            h = decimal.Multiply(h, new decimal(60));
            // Hue arrives in sixths of the circle, red-max giving -1..1, green-max 1..3 and
            // blue-max 3..5, and multiplying by 60 turns these into degrees. Negative results wrap
            // by adding 360: magenta (255, 0, 255) has red as max, so h = (0 - 1) / 1 = -1, times
            // 60 is -60, plus 360 is 300.
            if (decimal.Compare(h, decimal.Zero) < 0)
                h = decimal.Add(h, new decimal(360));

            //set the global properties for the query from outside
            _H = Convert.ToInt32(h) % 360;
            // Convert.ToInt32 on a decimal rounds halves to even; the % 360 on the hue folds a
            // value that rounds up to 360 back to 0, and _S and _V become whole percentages 0-100.
            _S = Convert.ToInt32(decimal.Multiply(s, new decimal(100)));
            _V = Convert.ToInt32(decimal.Multiply(v, new decimal(100)));
        }

        /// <summary>
        /// Get RGB from HSV values
        /// </summary>
        /// <param name="hue">Hue value</param>
        /// <param name="saturation">Saturation value</param>
        /// <param name="value">Value value</param>
        /// <returns></returns>
        private Color RGBColorFromHSV(int hue, int saturation, int value)
        {
            //hue:				0-359
            //saturation:	    0-100%
            //value:			0-100%
            //hi is calculated to check in which of the 6 cylinders the values are
            decimal hue_prim = new decimal(hue);
            // Saturation and value are scaled to 0..1 fractions; hue stays in degrees and is split
            // into a sector below.
            decimal saturation_prim = decimal.Divide(new decimal(saturation), new decimal(100));
            decimal value_prim = decimal.Divide(new decimal(value), new decimal(100));

            decimal red, green, blue;

            //this section catches the case where saturation is 0 which leads to returning a grey
            if (decimal.Compare(saturation_prim, decimal.Zero) == 0)
            {
                //means that the color is in the center of the circle
                red = value_prim;
                green = value_prim;
                blue = value_prim;
            }
            else
            {
                // h_timer is the hue in sixths, so hue 30 gives 0.5; hi is its whole part, the
                // sector 0-5, and f the fraction of the way through that sector.
                decimal h_timer = decimal.Divide(hue_prim, new decimal(60));
                int hi = Convert.ToInt32(Math.Floor(h_timer));
                decimal f = decimal.Subtract(h_timer, new decimal(hi));
                // pcol, qcol and tcol are the intermediate levels of the sector formula: p =
                // V(1-S) is the lowest channel, q = V(1-S*f) falls across the sector and t =
                // V(1-S(1-f)) rises across it.
                decimal pcol = decimal.Multiply(value_prim, decimal.Subtract(decimal.One, saturation_prim));
                decimal qcol = decimal.Multiply(value_prim,
                                                decimal.Subtract(decimal.One,
                                                                 decimal.Multiply(saturation_prim, f)));
                decimal tcol = decimal.Multiply(value_prim,
                                                decimal.Subtract(decimal.One,
                                                                 decimal.Multiply(saturation_prim,
                                                                                  decimal.Subtract(decimal.One, f))));
                // Each sector assigns V, p and q or t to the channels in rotation. Example: hue
                // 30, S 100, V 100 gives hi 0, f 0.5, p 0, t 0.5, so red 1, green 0.5, blue 0,
                // which become 255, 128 (127.5 rounded half to even) and 0.
                switch (hi)
                {
                    case 0:
                        red = value_prim;
                        green = tcol;
                        blue = pcol;
                        break;
                    case 1:
                        red = qcol;
                        green = value_prim;
                        blue = pcol;
                        break;
                    case 2:
                        red = pcol;
                        green = value_prim;
                        blue = tcol;
                        break;
                    case 3:
                        red = pcol;
                        green = qcol;
                        blue = value_prim;
                        break;
                    case 4:
                        red = tcol;
                        green = pcol;
                        blue = value_prim;
                        break;
                    case 5:
                        red = value_prim;
                        green = pcol;
                        blue = qcol;
                        break;
                    // A hue of 360 or more gives hi 6 or higher and lands here, yielding black;
                    // hue 359 still gives hi 5.
                    default:
                        red = decimal.Zero;
                        green = decimal.Zero;
                        blue = decimal.Zero;
                        break;
                }
            }
            // Fractions are scaled to 0..255 and rounded half to even by Convert.ToInt32; the
            // three-argument FromArgb makes the result fully opaque.
            return Color.FromArgb(Convert.ToInt32(decimal.Multiply(red, new decimal(255))),
                                  Convert.ToInt32(decimal.Multiply(green, new decimal(255))),
                                  Convert.ToInt32(decimal.Multiply(blue, new decimal(255))));
        }

        /// <summary>
        /// Calculate a new color
        /// </summary>
        /// <param name="x">current value of X according to the relevant colorstrip</param>
        /// <param name="y">current value of Y according to the relevant colorstrip</param>
        private void CalculateNewColor(int x, int y)
        {
            // Maps a mouse position in control coordinates onto the color fields according to the
            // drag source chosen in MouseDown, then pushes the values into the numeric boxes.
            // Because _modificationSource is not None during a drag, those pushes are ignored by
            // the ValueChanged handlers.
            switch (_modificationSource)
            {
                case ColorModificationSource.ColorCircle:
                    Point pt = new Point(x, y);
                    // The offset from the wheel centre, with Y still pointing down, which
                    // CalcDegrees accounts for.
                    Point centerPt = checked(new Point(x - _circleCenter.X, y - _circleCenter.Y));
                    checked
                    {
                        int degrees = CalcDegrees(centerPt);

                    // Distance from the centre as a fraction of the radius; a point exactly on the
                    // rim gives 1.
                    double distance = Math.Sqrt(centerPt.X * centerPt.X + centerPt.Y * centerPt.Y) / _circleRadius;
                    // Outside the wheel, saturation is capped at 100 and the marker point is moved
                    // onto the rim at the same angle, so dragging beyond the edge keeps tracking
                    // the hue.
                    if (distance > 1.0d)
                    {
                        distance = 1.0d;
                            pt = GetPoint(degrees, _circleRadius, new Point(_circleCenter.X, _circleCenter.Y));
                    }
                    // The wheel sets hue and saturation only; value is forced to 100, so any
                    // earlier V is replaced. Example: radius 70, centre (75, 75), a click at (110,
                    // 75) gives H 0, S 50 and RGB (255, 128, 128).
                    _H =
                        degrees;
                    _S = (int)Math.Round(distance * 100.0d);
                    _V =
                        100;

                        Color tempColor = RGBColorFromHSV(_H, _S, 100);
                    _Red =
                        tempColor.R;
                    _Green =
                        tempColor.G;
                    _Blue =
                        tempColor.B;
                        // The marker follows the mouse, or the rim point when clamped; for this
                        // source the coordinates are kept rather than recomputed from H and S at
                        // the end.
                        _colorPointX = pt.X;
                        _colorPointY = pt.Y;
                    }
                    break;
                // The bar cases share one scheme: the offset from the bar's left edge is clamped
                // at both ends and otherwise scaled by the bar width. Example for the 100-pixel
                // opacity bar at x 235: a mouse x of 285 gives offset 50, and 50 / 100 * 255 =
                // 127.5, which Math.Round takes to 128.
                case ColorModificationSource.RGB_Alpha:
                    //Keep the color point within the selectable range
                    int AlphaX = checked(x - pnlA.Left);
                    if (AlphaX <= 0)
                    {
                        //Set position to left most and current color
                        _Alpha = 0;
                    }
                    else if (AlphaX >= pnlA.Width)
                    {
                        //Set to right most and new color
                        _Alpha = 255;
                    }
                    else
                    {
                        _Alpha = checked((byte)Math.Round((double)AlphaX / pnlA.Width * 255));
                    }

                    // Only the alpha case updates nudA, and it leaves the RGB and HSV fields
                    // alone, since opacity takes no part in either model.
                    nudA.Value = new decimal(_Alpha);
                    break;
                // The red, green and blue bars each change one channel and then re-derive H, S and
                // V from all three.
                case ColorModificationSource.RGB_Red:
                    //Keep the color point within the selectable range
                    int RedX = checked(x - pnlR.Left);
                    if (RedX <= 0)
                    {
                        //Set position to left most and current color
                        _Red = 0;
                    }
                    else if (RedX >= pnlA.Width)
                    {
                        //Set to right most and new color
                        _Red = 255;
                    }
                    else
                    {
                        // Inside the bar the offset over the width gives the channel level: an
                        // offset of 25 on a 100-pixel bar gives 63.75, rounded to 64.
                        _Red = checked((byte)Math.Round((double)RedX / pnlR.Width * 255));
                    }
                    GetHSVFromRGB(_Red, _Green, _Blue);
                    break;
                case ColorModificationSource.RGB_Green:
                    //Keep the color point within the selectable range
                    int GreenX = checked(x - pnlG.Left);
                    if (GreenX <= 0)
                    {
                        //Set position to left most and current color
                        _Green = 0;
                    }
                    else if (GreenX >= pnlA.Width)
                    {
                        //Set to right most and new color
                        _Green = 255;
                    }
                    else
                    {
                        _Green = checked((byte)Math.Round((double)GreenX / pnlG.Width * 255));
                    }
                    GetHSVFromRGB(_Red, _Green, _Blue);
                    break;
                case ColorModificationSource.RGB_Blue:
                    //Keep the color point within the selectable range
                    int BlueX = checked(x - pnlB.Left);
                    if (BlueX <= 0)
                    {
                        //Set position to left most and current color
                        _Blue = 0;
                    }
                    else if (BlueX >= pnlA.Width)
                    {
                        //Set to right most and new color
                        _Blue = 255;
                    }
                    else
                    {
                        _Blue = checked((byte)Math.Round((double)BlueX / pnlB.Width * 255));
                    }
                    GetHSVFromRGB(_Red, _Green, _Blue);
                    break;
                // The hue, saturation and value bars each change one HSV field and then rebuild
                // the RGB channels from all three.
                case ColorModificationSource.HSV_Hue:
                    //Keep the color point within the selectable range
                    int HueX = checked(x - pnlH.Left);
                    if (HueX <= 0)
                    {
                        //Set position to left most and current color
                        _H = 0;
                    }
                    else if (HueX >= pnlH.Width)
                    {
                        //Set to right most and new color
                        _H = 359;
                    }
                    else
                    {
                        checked
                        {
                            // The bar maps its width onto 0-359, so the right edge gives 359 and
                            // the hue stays inside the range RGBColorFromHSV handles as sectors
                            // 0-5. Offset 50 of 100 gives 179.5, rounded to 180.
                            _H = (int)Math.Round((double)HueX / (double)pnlH.Width * 359.0d);
                        }
                    }
                    Color tmpColor1 = RGBColorFromHSV(_H, _S, _V);
                    _Red = tmpColor1.R;
                    _Green = tmpColor1.G;
                    _Blue = tmpColor1.B;
                    break;
                case ColorModificationSource.HSV_Saturation:
                    //Keep the color point within the selectable range
                    int SatX = checked(x - pnlS.Left);
                    if (SatX <= 0)
                    {
                        //Set position to left most and current color
                        _S = 0;
                    }
                    else if (SatX >= pnlS.Width)
                    {
                        //Set to right most and new color
                        _S = 100;
                    }
                    else
                    {
                        // Saturation spans 0-100 across the bar: offset 30 of 100 gives 30.
                        _S = checked((int)Math.Round((double)SatX / (double)pnlS.Width * 100));
                    }
                    Color tmpColor2 = RGBColorFromHSV(_H, _S, _V);
                    _Red = tmpColor2.R;
                    _Green = tmpColor2.G;
                    _Blue = tmpColor2.B;
                    break;
                case ColorModificationSource.HSV_Value:
                    //Keep the color point within the selectable range
                    int ValX = checked(x - pnlV.Left);
                    if (ValX <= 0)
                    {
                        //Set position to left most and current color
                        _V = 0;
                    }
                    else if (ValX >= pnlV.Width)
                    {
                        //Set to right most and new color
                        _V = 100;
                    }
                    else
                    {
                        // Value is scaled the same way as saturation; V 0 gives black whatever H
                        // and S are.
                        _V = checked((int)Math.Round((double)ValX / pnlV.Width * 100));
                    }
                    Color tmpColor3 = RGBColorFromHSV(_H, _S, _V);
                    _Red = tmpColor3.R;
                    _Green = tmpColor3.G;
                    _Blue = tmpColor3.B;
                    break;
            }

            //Set the new values in the UI
            nudR.Value = new decimal(_Red);
            // All six RGB and HSV boxes are refreshed, including those of the model that drove the
            // change, so after each drag step the boxes match the fields.
            nudG.Value = new decimal(_Green);
            nudB.Value = new decimal(_Blue);
            nudH.Value = new decimal(_H);
            nudS.Value = new decimal(_S);
            nudV.Value = new decimal(_V);

            //The Colorcirclemode should stay where it is - the rest make the color circle recalculate their position
            if (_modificationSource != ColorModificationSource.ColorCircle & _modificationSource != ColorModificationSource.None)
            {
                // Bar drags move the wheel marker to the point implied by the resulting H and S; a
                // change that touches only V or alpha leaves those unchanged, so the marker stays
                // put.
                Point pt = GetColorCirclePointFromHSV();
                _colorPointX = pt.X;
                _colorPointY = pt.Y;
            }
        }

        /// <summary>
        /// Calculate Degrees
        /// </summary>
        /// <param name="pt">point to check</param>
        /// <returns>Degrees as an integer</returns>
        private int CalcDegrees(Point pt)
        {
            // Converts an offset from the wheel centre, in screen orientation with Y down, into an
            // angle 0-359 measured counter-clockwise from the right.
            int ThisDegree;

            // Straight below the centre (Y positive) is 270 and straight above is 90; the centre
            // itself, (0, 0), also gives 90.
            if (pt.X == 0)
            {
                if (pt.Y > 0)
                {
                    ThisDegree = 270;
                }
                else
                {
                    ThisDegree = 90;
                }
            }
            else
            {
                // Atan only covers -90..90 degrees, and its result is negated because screen Y
                // grows downwards. Example: (10, -10), up and to the right, gives -atan(-1) = 45.
                ThisDegree = checked((int)Math.Round(
                    -Math.Atan(pt.Y / (double)pt.X) * DEGREES_PER_RADIAN));
                // Left of the centre the angle lies in the opposite half-plane, so 180 is added:
                // (-10, -10) gives -45 + 180 = 135.
                if (pt.X < 0)
                {
                    ThisDegree += 180;
                }
                // Adding 360 before the remainder makes negative angles positive: (10, 10), down
                // and to the right, gives -45 and then 315.
                ThisDegree = (ThisDegree + 360) % 360;
            }

            return ThisDegree;
        }

        /// <summary>
        /// Calculate the new color based on RGB numericupdown values
        /// </summary>
        /// <param name="sender">ignored</param>
        /// <param name="e">ignored</param>
        /// <remarks>
        /// Updates the global variables
        /// to recalc the RGB and HSV values
        /// </remarks>
        private void NumericUpDown_RGB_ValueChanged(object sender, EventArgs e)
        {
            //If the value was changed from outside - not the color circle
            if (_modificationSource == ColorModificationSource.None)
            {
                // Acts only when no drag is in progress, so it reacts to the user spinning or
                // typing in a box and to code that sets a box outside a drag. The sender selects
                // which channel to read; Convert.ToByte stays in range because these boxes stop at
                // 255.
                if (sender == nudA)
                {
                    _Alpha = Convert.ToByte(nudA.Value);
                }
                else if (sender == nudR)
                {
                    _Red = Convert.ToByte(nudR.Value);
                }
                else if (sender == nudG)
                {
                    _Green = Convert.ToByte(nudG.Value);
                }
                else if (sender == nudB)
                {
                    _Blue = Convert.ToByte(nudB.Value);
                }

                //recalculate the other values
                GetHSVFromRGB(_Red, _Green, _Blue);
                // Invalidate(false) repaints this control without forcing its child controls to
                // repaint.
                Invalidate(false);
                // The wheel marker is moved to match the newly derived H and S.
                Point pt = GetColorCirclePointFromHSV();
                _colorPointX = pt.X;
                _colorPointY = pt.Y;
            }
        }

        /// <summary>
        /// Calculate the new color based on HSV numericupdown values
        /// </summary>
        /// <param name="sender">ignored</param>
        /// <param name="e">ignored</param>
        /// <remarks>updates the global variables
        /// to recalc the RGB and HSV values</remarks>
        private void NumericUpDown_HSV_ValueChanged(object sender, EventArgs e)
        {
            //If the value was changed from outside - not the color circle
            if (_modificationSource == ColorModificationSource.None)
            {
                // The changed box replaces one of _H, _S or _V, and the RGB channels are rebuilt
                // from all three; alpha is untouched.
                if (sender == nudH)
                {
                    _H = Convert.ToInt32(nudH.Value);
                }
                else if (sender == nudS)
                {
                    _S = Convert.ToInt32(nudS.Value);
                }
                else if (sender == nudV)
                {
                    _V = Convert.ToInt32(nudV.Value);
                }


                //recalculate the other values
                Color tempColor = RGBColorFromHSV(_H, _S, _V);
                // Example: S 0 with V 50 makes each channel 0.5 * 255 = 127.5, stored as 128.
                _Red = tempColor.R;
                _Green = tempColor.G;
                _Blue = tempColor.B;
                Invalidate(false);
                Point pt = GetColorCirclePointFromHSV();
                _colorPointX = pt.X;
                _colorPointY = pt.Y;
            }
        }

        /// <summary>
        /// Ends any drag: resetting the source reactivates the numeric-box handlers, and
        /// Cursor.Show pairs with the Cursor.Hide done when the drag began.
        /// </summary>
        private void CustomColorDialog_MouseUp(object sender, MouseEventArgs e)
        {
            _modificationSource = ColorModificationSource.None;
            Cursor.Show();
        }

        /// <summary>
        /// Only a left press starts a drag. The regions are tested in a fixed order and the first
        /// hit wins; a press on the opacity bar starts nothing when alpha is disabled, and a press
        /// outside every region leaves the source None so nothing else happens.
        /// </summary>
        private void CustomColorDialog_MouseDown(object sender, MouseEventArgs e)
        {

            if (e.Button == MouseButtons.Left)
            {
                if (_circleRegion != null && _circleRegion.IsVisible(e.X, e.Y))
                {
                    _modificationSource = ColorModificationSource.ColorCircle;
                }
                else if (_AlphaRegion != null && _AlphaRegion.IsVisible(e.X, e.Y))
                {
                    if (_alphaEnabled)
                    {
                        _modificationSource = ColorModificationSource.RGB_Alpha;
                    }
                }
                else if (_RedRegion != null && _RedRegion.IsVisible(e.X, e.Y))
                {
                    _modificationSource = ColorModificationSource.RGB_Red;
                }
                else if (_GreenRegion != null && _GreenRegion.IsVisible(e.X, e.Y))
                {
                    _modificationSource = ColorModificationSource.RGB_Green;
                }
                else if (_BlueRegion != null && _BlueRegion.IsVisible(e.X, e.Y))
                {
                    _modificationSource = ColorModificationSource.RGB_Blue;
                }
                else if (_HRegion != null && _HRegion.IsVisible(e.X, e.Y))
                {
                    _modificationSource = ColorModificationSource.HSV_Hue;
                }
                else if (_SRegion != null && _SRegion.IsVisible(e.X, e.Y))
                {
                    _modificationSource = ColorModificationSource.HSV_Saturation;
                }
                else if (_VRegion != null && _VRegion.IsVisible(e.X, e.Y))
                {
                    _modificationSource = ColorModificationSource.HSV_Value;
                }

                if (_modificationSource != ColorModificationSource.None)
                {
                    // The pointer is hidden for the whole drag, and the press position itself is
                    // applied at once, so a click without movement still changes the color.
                    Cursor.Hide();
                    CalculateNewColor(e.X, e.Y);
                    Invalidate(false);
                }
            }
        }

        /// <summary>
        /// While the left button stays down, each move re-applies CalculateNewColor with the source
        /// chosen at the press and repaints.
        /// </summary>
        private void CustomColorDialog_MouseMove(object sender, MouseEventArgs e)
        {
            if (e.Button == MouseButtons.Left && _modificationSource != ColorModificationSource.None)
            {
                CalculateNewColor(e.X, e.Y);
                Invalidate(false);
            }
        }

        /// <summary>
        /// Restores the 22 opaque built-in swatch colors. The top row, pnlCol1-11, holds black,
        /// dark grey and nine saturated hues; the bottom row, pnlCol12-22, holds white, mid grey
        /// and darker shades of similar hues in the same order.
        /// </summary>
        private void GetPaletteDefaults()
        {
            pnlCol1.BackColor = Color.FromArgb(255, 0, 0, 0);
            pnlCol2.BackColor = Color.FromArgb(255, 64, 64, 64);

            pnlCol3.BackColor = Color.FromArgb(255, 255, 0, 0);
            pnlCol4.BackColor = Color.FromArgb(255, 255, 106, 0);
            pnlCol5.BackColor = Color.FromArgb(255, 76, 255, 0);
            pnlCol6.BackColor = Color.FromArgb(255, 0, 255, 144);
            pnlCol7.BackColor = Color.FromArgb(255, 0, 106, 179);
            pnlCol8.BackColor = Color.FromArgb(255, 0, 38, 255);
            pnlCol9.BackColor = Color.FromArgb(255, 72, 0, 255);
            pnlCol10.BackColor = Color.FromArgb(255, 178, 0, 255);
            pnlCol11.BackColor = Color.FromArgb(255, 255, 0, 110);

            pnlCol12.BackColor = Color.FromArgb(255, 255, 255, 255);
            pnlCol13.BackColor = Color.FromArgb(255, 128, 128, 128);

            pnlCol14.BackColor = Color.FromArgb(255, 127, 0, 0);
            pnlCol15.BackColor = Color.FromArgb(255, 127, 51, 0);
            pnlCol16.BackColor = Color.FromArgb(255, 38, 127, 0);
            pnlCol17.BackColor = Color.FromArgb(255, 0, 127, 70);
            pnlCol18.BackColor = Color.FromArgb(255, 0, 74, 127);
            pnlCol19.BackColor = Color.FromArgb(255, 0, 19, 127);
            pnlCol20.BackColor = Color.FromArgb(255, 33, 0, 127);
            pnlCol21.BackColor = Color.FromArgb(255, 87, 0, 127);
            pnlCol22.BackColor = Color.FromArgb(255, 127, 0, 55);
        }

        /// <summary>
        /// Procedure called to draw individual items (lines) in a combo box.
        /// </summary>
        /// <param name="sender">Ignored.</param>
        /// <param name="e">Drawing event arguments from the form designer.</param>
        private void cmbSysColors_DrawItem(object sender, DrawItemEventArgs e)
        {
            // Paints one line of the owner-drawn combo box; each item's text is a known color
            // name, and the swatch uses that color at full opacity.
            if (sender is ComboBox)
            {   
                ComboBox tmpcmb = (ComboBox)sender;
                // Index -1 is passed when there is no item to draw, and nothing is painted then.
                if (e.Index >= 0)
                {
                    string tmpcmbItem = string.Empty;
                    SolidBrush brush_Text = null, brush_tpmBK = null;
                    Color tmpColor;
                    SizeF sizeText;

                    try
                    {
                        tmpcmbItem = tmpcmb.Items[e.Index].ToString();
                        // FromName resolves the KnownColor name; forcing alpha to 255 makes names
                        // with zero alpha, such as Transparent, show as a solid swatch.
                        tmpColor = Color.FromArgb(255, Color.FromName(tmpcmbItem));
                        brush_tpmBK = new SolidBrush(tmpColor);
                        brush_Text = new SolidBrush(e.ForeColor);

                        sizeText = e.Graphics.MeasureString(tmpcmbItem, e.Font);

                        // A selected item is painted as a full-width band of its own color with
                        // the name centred on it; other items get a small swatch beside the name.
                        if ((e.State & DrawItemState.HotLight) == DrawItemState.Selected || (e.State & DrawItemState.Selected) == DrawItemState.Selected)
                        {
                            // Text contrast uses the weighted brightness R*299 + G*587 + B*114,
                            // whose weights total 1000; below 96000, an average level of 96 out of
                            // 255, the text is white. Example: Navy (0, 0, 128) gives 14592, so
                            // white; Yellow (255, 255, 0) gives 225930, so black.
                            long iRGBTotal = checked((int)tmpColor.R * 299 + (int)tmpColor.G * 587 + (int)tmpColor.B * 114);
                            if (iRGBTotal < 96000L) //border below which it is too dark
                                brush_Text = new SolidBrush(Color.White);
                            else
                                brush_Text = new SolidBrush(Color.Black);

                            // The band is inset by one pixel on each side and outlined in black.
                            e.Graphics.FillRectangle(brush_tpmBK, e.Bounds.X + 1, e.Bounds.Y + 1, e.Bounds.Width - 2, e.Bounds.Height - 2);
                            e.Graphics.DrawRectangle(Pens.Black, e.Bounds.X + 1, e.Bounds.Y + 1, e.Bounds.Width - 2, e.Bounds.Height - 2);
                            e.Graphics.DrawString(tmpcmbItem, e.Font, brush_Text, e.Bounds.Width / 2f - sizeText.Width / 2, e.Bounds.Y + e.Bounds.Height / 2f - sizeText.Height / 2);
                        }
                        else
                        {
                            e.DrawBackground();
                            // The swatch is twice the item height wide, and the name is drawn 2H +
                            // 6 pixels from the left, just clear of the swatch, centred vertically
                            // in the item.
                            e.Graphics.FillRectangle(brush_tpmBK, e.Bounds.X + 1, e.Bounds.Y + 1, e.Bounds.Height * 2, e.Bounds.Height - 2);
                            e.Graphics.DrawRectangle(Pens.Black, e.Bounds.X + 1, e.Bounds.Y + 1, e.Bounds.Height * 2, e.Bounds.Height - 2);
                            e.Graphics.DrawString(tmpcmbItem, e.Font, brush_Text, e.Bounds.Height * 2 + 1 + 5, e.Bounds.Y + e.Bounds.Height / 2f - sizeText.Height / 2);
                        }

                    }
                    catch (Exception)
                    {

                    }
                    finally
                    {
                        // Drawing errors are swallowed above; this block disposes the brushes
                        // whether or not drawing failed.
                        if (brush_Text != null)
                        {
                            brush_Text.Dispose();
                            brush_Text = null;
                        }
                        if (brush_tpmBK != null)
                        {
                            brush_tpmBK.Dispose();
                            brush_tpmBK = null;
                        }
                    }
                }
                tmpcmb = null;
            }
        }

        /// <summary>
        /// Select a color from a predefined color in the combo box
        /// </summary>
        /// <param name="sender">Ignored.</param>
        /// <param name="e">Ignored.</param>
        private void cmbSysColors_SelectedIndexChanged(object sender, EventArgs e)
        {
            // Applies a known color chosen in the combo box, taking alpha from the named color as
            // well as the three channels.
            try
            {
                if (cmbSysColors.SelectedItem != null)
                {
                    string tmpCBitem = cmbSysColors.SelectedItem.ToString();
                    _selectedColor = Color.FromName(tmpCBitem);
                    _Alpha = _selectedColor.A;
                    _Red = _selectedColor.R;
                    _Green = _selectedColor.G;
                    _Blue = _selectedColor.B;

                    GetHSVFromRGB(_Red, _Green, _Blue);
                    // Each box assignment that changes a value raises that box's ValueChanged
                    // handler, which acts here because no drag is in progress and re-derives the
                    // other model from the box just set.
                    nudA.Value = _Alpha;
                    nudR.Value = _Red;
                    nudG.Value = _Green;
                    nudB.Value = _Blue;
                    nudH.Value = _H;
                    nudS.Value = _S;
                    nudV.Value = _V;
                }
            }
            catch (Exception ex)
            {
                string strMessage;
                strMessage = "cmbSysColors_SelectedIndexChanged():" + ControlChars.CrLf + ex.ToString();
                // Failures are shown in a message box with the method name and exception text
                // instead of being propagated.
                Interaction.MsgBox(strMessage, MsgBoxStyle.OkOnly);
            }
        }

        /// <summary>
        /// Fill a combo box with all the known Windows colors.
        /// </summary>
        private void GetKnownColorList()
        {
            // Fills the combo box with every KnownColor name, sorted, and widens its drop-down to
            // fit the longest name plus room for the swatch.
            string[] GetKnownColorList;
            int maxWidth;
            SizeF sizeText;
            Graphics graphic = null;

            try
            {
                GetKnownColorList = Enum.GetNames(typeof(System.Drawing.KnownColor));
                // maxWidth starts at the current drop-down width, 128 from InitializeComponent, so
                // after the +80 below the drop-down always grows: to 208 if no name is wider than
                // 128, otherwise to the widest name plus 80.
                maxWidth = cmbSysColors.DropDownWidth;
                // CreateGraphics gives a surface for measuring the names in the combo box font;
                // the finally block disposes it.
                graphic = CreateGraphics();

                foreach (string item in GetKnownColorList)
                {                    
                    sizeText = graphic.MeasureString(item, cmbSysColors.Font);
                    int itemWidth = checked((int)Math.Round(sizeText.Width));
                    if (itemWidth > maxWidth)
                    {
                        maxWidth = itemWidth;
                    }
                }
                maxWidth = checked(maxWidth + 80);

                var combo = cmbSysColors;
                combo.Items.AddRange(GetKnownColorList);
                // Setting Sorted after AddRange sorts the items already added alphabetically.
                combo.Sorted = true;
                if (maxWidth > combo.DropDownWidth)
                {
                    combo.DropDownWidth = maxWidth;
                }
                combo = null;
                GetKnownColorList = null;
            }
            catch (Exception ex)
            {
                string strMessage;
                strMessage = "GetKnownColorList():" + ControlChars.CrLf + ex.ToString();
                Interaction.MsgBox(strMessage, MsgBoxStyle.OkOnly);
            }
            finally
            {
                if (graphic != null)
                {
                    graphic.Dispose();
                    graphic = null;
                }
            }
        }

        /// <summary>
        /// Select a color from the predefined palette
        /// </summary>
        /// <param name="sender">Ignored.</param>
        /// <param name="e">Ignored.</param>
        /// <remarks>
        /// Left-click on the palette sets the color picker to that color.
        /// Right-click on the palette sets the palette color to the current color.
        /// </remarks>
        private void SelectColorFromPalette(object sender, MouseEventArgs e)
        {
            // The sender must be a Panel; other senders and buttons other than left and right are
            // ignored. The left-click path copies alpha too, so a translucent swatch also sets the
            // opacity.
            try
            {
                if (sender is Panel)
                {
                    Panel pnlTmp = (Panel)sender;
                    switch (e.Button)
                    {
                        case MouseButtons.Left: //Get color
                            Color tmpColor = pnlTmp.BackColor;
                            _Alpha = tmpColor.A;
                            _Red = tmpColor.R;
                            _Green = tmpColor.G;
                            _Blue = tmpColor.B;

                            // Fields are set before the boxes; each box whose value changes then
                            // raises its handler, which re-derives the other model from it.
                            GetHSVFromRGB(_Red, _Green, _Blue);
                            nudA.Value = _Alpha;
                            nudR.Value = _Red;
                            nudG.Value = _Green;
                            nudB.Value = _Blue;
                            nudH.Value = _H;
                            nudS.Value = _S;
                            nudV.Value = _V;
                            // The wheel marker is moved to the swatch's hue and saturation.
                            Point pt = GetColorCirclePointFromHSV();
                            _colorPointX = pt.X;
                            _colorPointY = pt.Y;
                            break;
                        case MouseButtons.Right: //Set palette color
                            // The current channels, alpha included, are copied into the swatch; no
                            // other state changes.
                            pnlTmp.BackColor = Color.FromArgb(_Alpha, _Red, _Green, _Blue);
                            break;
                    }
                    pnlTmp = null;
                }
            }
            catch (Exception ex)
            {
                string strMessage;
                strMessage = "SelectColorFromPalette():" + ControlChars.CrLf + ex.ToString();
                Interaction.MsgBox(strMessage, MsgBoxStyle.OkOnly);
            }
        }
        
        /// <summary>
        /// Commits the edit: the result is composed from the four channel fields, so it reflects
        /// whichever input path last set them.
        /// </summary>
        private void btnOK_Click(object sender, EventArgs e)
        {
            _selectedColor = Color.FromArgb(_Alpha, _Red, _Green, _Blue);
            _dialogResult = System.Windows.Forms.DialogResult.OK;
            
            //close the dropdown 
            if (_service != null)
            {
                // With a null service the result is recorded but nothing is closed.
                _service.CloseDropDown();
            }

        }

        /// <summary>
        /// Cancel does not rebuild _selectedColor from the channels; it only records the result and
        /// closes the drop-down.
        /// </summary>
        private void btnCancel_Click(object sender, EventArgs e)
        {
            _dialogResult = System.Windows.Forms.DialogResult.Cancel;
            
            //close the dropdown 
            if (_service!= null)
            {
                _service.CloseDropDown();
            }
        }

        /// <summary>
        /// Set the border for the eyedropper button when the mouse is over it
        /// </summary>
        /// <param name="sender">Ignored.</param>
        /// <param name="e">Ignored.</param>
        private void btnEyeDropper_MouseEnter(object sender, EventArgs e)
        {
            // Shows a one-pixel border while hovered; with FlatStyle.Flat and border size 0 the
            // button is otherwise borderless.
            btnEyeDropper.FlatAppearance.BorderSize = 1;
        }

        /// <summary>
        /// Turn off the border for the eyedropper button when the mouse moves beyond it.
        /// </summary>
        /// <param name="sender">Ignored.</param>
        /// <param name="e">Ignored.</param>
        private void btnEyeDropper_MouseLeave(object sender, EventArgs e)
        {
            btnEyeDropper.FlatAppearance.BorderSize = 0;
        }

        /// <summary>
        /// Track the mouse movement when it is being used as an eyedropper.
        /// </summary>
        /// <param name="sender">Ignored.</param>
        /// <param name="e">Contains the position of the mouse.</param>
        private void btnEyeDropper_MouseMove(object sender, MouseEventArgs e)
        {
            // After the left button is pressed on the eyedropper button, that button keeps
            // receiving mouse moves even outside the control while the button is held, so the
            // pointer can sample anywhere on the screen.
            try
            {
                if (e.Button == MouseButtons.Left)
                {
                    if (_zoomBMP == null)
                    {
                        // The capture bitmap is created once per drag: pnlPalette is 60 pixels
                        // high, so 60 / 5 gives a 12x12 capture.
                        _zoomBMP = checked(new Bitmap((int)Math.Round(pnlPalette.Height / (double)ZOOMFACTOR), (int)Math.Round(pnlPalette.Height / (double)ZOOMFACTOR)));
                    }
                    // Control.MousePosition is in screen coordinates, matching CopyFromScreen; the
                    // capture is centred on the pointer, so a pointer at (500, 300) copies from
                    // (494, 294).
                    Point shot_postion = Control.MousePosition;

                    shot_postion.X = checked((int)Math.Round(shot_postion.X - _zoomBMP.Width / 2.0d));
                    shot_postion.Y = checked((int)Math.Round(shot_postion.Y - _zoomBMP.Height / 2.0d));
                    Graphics g = Graphics.FromImage(_zoomBMP);
                    g.CopyFromScreen(shot_postion.X, shot_postion.Y, 0, 0, _zoomBMP.Size);
                    g.Dispose();
                    g = null;

                    // The color is read from the capture's middle pixel, (6, 6) for a 12x12
                    // bitmap, which is the pixel under the pointer.
                    _eyeDropperColor = _zoomBMP.GetPixel(checked((int)Math.Round(_zoomBMP.Width / 2.0d)), checked((int)Math.Round(_zoomBMP.Height / 2.0d)));
                    // Only the palette's rectangle is invalidated; the palette panel is hidden
                    // during the drag, so that part of this control is what gets repainted.
                    Invalidate(pnlPalette.Bounds);
                }
            }
            catch (Exception ex)
            {
                string strMessage;
                strMessage = "btnEyeDropper_MouseMove:" + ControlChars.CrLf + ex.ToString();
                Interaction.MsgBox(strMessage, MsgBoxStyle.OkOnly);
            }
        }

        /// <summary>
        /// Start using the mouse as an eyedropper.
        /// </summary>
        /// <param name="sender">Ignored.</param>
        /// <param name="e">Mouse event argument.</param>
        private void btnEyeDropper_MouseDown(object sender, MouseEventArgs e)
        {
            // Pressing switches to eyedropper mode: cross cursor, relabelled heading and palette
            // panel hidden.
            if (e.Button == MouseButtons.Left)
            {
                btnEyeDropper.Cursor = Cursors.Cross;
                lblPalette.Text = "EyeDroppper";
                pnlPalette.Visible = false;
                _usingEyeDropper = true;
            }
        }

        private void btnEyeDropper_MouseUp(object sender, MouseEventArgs e)
        {
            try
            {
                if (e.Button == MouseButtons.Left)
                {
                    // Release applies the last sample as an opaque color; releasing without any
                    // move applies the default sample, whose channels are all 0.
                    _selectedColor = _eyeDropperColor;
                    _Alpha = 255;
                    _Red = _eyeDropperColor.R;
                    _Green = _eyeDropperColor.G;
                    _Blue = _eyeDropperColor.B;
                    GetHSVFromRGB(_Red, _Green, _Blue);
                    // The capture bitmap is freed so the next press creates a new one.
                    if (_zoomBMP != null)
                    {
                        _zoomBMP.Dispose();
                        _zoomBMP = null;
                    }
                    // Boxes are refreshed after the fields; with no drag source set, each box
                    // whose value changes raises its handler.
                    nudA.Value = _Alpha;
                    nudR.Value = _Red;
                    nudG.Value = _Green;
                    nudB.Value = _Blue;
                    nudH.Value = _H;
                    nudS.Value = _S;
                    nudV.Value = _V;
                    lblPalette.Text = "Palette";
                    _usingEyeDropper = false;
                    // The palette and cursor are restored and the whole control is repainted.
                    pnlPalette.Visible = true;
                    btnEyeDropper.Cursor = Cursors.Default;
                    Invalidate();
                }
            }
            catch (Exception ex)
            {
                string strMessage;
                strMessage = "btnEyeDropper_MouseUp:" + ControlChars.CrLf + ex.ToString();
                Interaction.MsgBox(strMessage, MsgBoxStyle.OkOnly);
            }
        }

        /// <summary>
        /// Import a set of colors for the color palette
        /// </summary>
        /// <param name="sender">Ignored.</param>
        /// <param name="e">Ignored</param>
        /// <remarks>
        /// Launches the color palette management form to load in a palette file.
        /// </remarks>
        private void btnImportPalette_Click(object sender, EventArgs e)
        {
            // Shows the palette manager in import mode and, on OK, copies the returned colors into
            // the swatches in order; a null or empty result changes nothing. limit is the last
            // index used: 5 colors give 4 and fill pnlCol1-5, leaving the rest, while 30 colors
            // stop at 21, so only the first 22 are used.
            frmColorPaletteManager frm = new frmColorPaletteManager(ColorPaletteAction.Import);
            if (frm.ShowDialog() == DialogResult.OK)
            {
                Color[] tmpColors = frm.GetPalette();
                if (tmpColors != null && tmpColors.Length > 0)
                {
                    int limit = 21;
                    if (tmpColors.Length - 1 < limit)
                    {
                        limit = checked(tmpColors.Length - 1);
                    }
                    for (int x = 0; x <= limit; x++)
                    {
                        // Swatches are found by Name through the Controls key lookup; a name with
                        // no match yields null and is skipped.
                        Control ctrl = pnlPalette.Controls["pnlCol" + (x + 1).ToString()];
                        if (ctrl != null && ctrl is Panel)
                        {
                            Panel pnlColor = (Panel)ctrl;
                            pnlColor.BackColor = tmpColors[x];
                            pnlColor = null;
                        }
                        ctrl = null;
                    }
                }
            }
            // The manager form is disposed whether or not OK was chosen.
            frm.Dispose();
            frm = null;
        }

        /// <summary>
        /// Export the color palette to a file.
        /// </summary>
        /// <param name="sender">Ignored.</param>
        /// <param name="e">Ignored.</param>
        /// <remarks>
        /// Launches the color palette manager to save the current palette to a file.
        /// </remarks>
        private void btnExportPalette_Click(object sender, EventArgs e)
        {
            // Shows the palette manager in export mode and, on OK, gathers all 22 swatch colors in
            // pnlCol1-22 order; a swatch that cannot be found leaves the default Color in its
            // slot.
            frmColorPaletteManager frm = new frmColorPaletteManager(ColorPaletteAction.Export);
            if (frm.ShowDialog() == DialogResult.OK)
            {
                Color[] tmpColors = new Color[22];
                for (int x = 0; x <= 21; x++)
                {
                    Control ctrl = pnlPalette.Controls["pnlCol" + (x + 1).ToString()];
                    if (ctrl != null && ctrl is Panel)
                    {
                        Panel pnlColor = (Panel)ctrl;
                        tmpColors[x] = pnlColor.BackColor;
                        pnlColor = null;
                    }
                    ctrl = null;
                }
                // The array is passed to SavePalette by reference.
                frm.SavePalette(ref tmpColors);
                tmpColors = null;
            }
            frm.Dispose();
            frm = null;
        }

        /// <summary>
        /// Get the default color palette
        /// </summary>
        /// <param name="sender">Ignored.</param>
        /// <param name="e">Ignored.</param>
        private void btnDefaultPalette_Click(object sender, EventArgs e)
        {
            // Resets every swatch to the built-in colors, replacing imported or right-click
            // changes.
            GetPaletteDefaults();
        }

    }
}
