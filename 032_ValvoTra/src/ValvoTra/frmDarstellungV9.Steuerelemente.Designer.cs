using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using System;
namespace ValvoTra
{
    [global::Microsoft.VisualBasic.CompilerServices.DesignerGenerated()]
    public partial class frmDarstellungV9 : System.Windows.Forms.Form
    {

        internal virtual System.Windows.Forms.Button btnCancel
        {
            get
            {
                return _btnCancel;
            }

            [System.Diagnostics.DebuggerNonUserCode()]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                System.EventHandler value_Click = btnCancel_Click;
                if (_btnCancel != null)
                {
                    _btnCancel.Click -= value_Click;
                }

                _btnCancel = value;
                if (_btnCancel != null)
                {
                    _btnCancel.Click += value_Click;
                }
            }
        }

        internal virtual System.Windows.Forms.Button btnOK
        {
            get
            {
                return _btnOK;
            }

            [System.Diagnostics.DebuggerNonUserCode()]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                System.EventHandler value_Click = btnOK_Click;
                if (_btnOK != null)
                {
                    _btnOK.Click -= value_Click;
                }

                _btnOK = value;
                if (_btnOK != null)
                {
                    _btnOK.Click += value_Click;
                }
            }
        }

        internal virtual System.Windows.Forms.GroupBox grpPreview
        {
            get
            {
                return _grpPreview;
            }

            [System.Diagnostics.DebuggerNonUserCode()]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                _grpPreview = value;
            }
        }

        internal virtual System.Windows.Forms.GroupBox grpStyles
        {
            get
            {
                return _grpStyles;
            }

            [System.Diagnostics.DebuggerNonUserCode()]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                _grpStyles = value;
            }
        }

        internal virtual System.Windows.Forms.TabControl tabDarstellung
        {
            get
            {
                return _tabDarstellung;
            }

            [System.Diagnostics.DebuggerNonUserCode()]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                _tabDarstellung = value;
            }
        }

        internal virtual System.Windows.Forms.TabPage tabNormal
        {
            get
            {
                return _tabNormal;
            }

            [System.Diagnostics.DebuggerNonUserCode()]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                _tabNormal = value;
            }
        }

        internal virtual System.Windows.Forms.GroupBox grpTextLocationNormal
        {
            get
            {
                return _grpTextLocationNormal;
            }

            [System.Diagnostics.DebuggerNonUserCode()]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                _grpTextLocationNormal = value;
            }
        }

        internal virtual System.Windows.Forms.GroupBox grpSymbolLocationNormal
        {
            get
            {
                return _grpSymbolLocationNormal;
            }

            [System.Diagnostics.DebuggerNonUserCode()]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                _grpSymbolLocationNormal = value;
            }
        }

        internal virtual System.Windows.Forms.GroupBox grpTextImageRelationNormal
        {
            get
            {
                return _grpTextImageRelationNormal;
            }

            [System.Diagnostics.DebuggerNonUserCode()]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                _grpTextImageRelationNormal = value;
            }
        }

        internal virtual System.Windows.Forms.GroupBox grpImageLayoutNormal
        {
            get
            {
                return _grpImageLayoutNormal;
            }

            [System.Diagnostics.DebuggerNonUserCode()]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                _grpImageLayoutNormal = value;
            }
        }

        internal virtual System.Windows.Forms.GroupBox grpTextsFontsNormal
        {
            get
            {
                return _grpTextsFontsNormal;
            }

            [System.Diagnostics.DebuggerNonUserCode()]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                _grpTextsFontsNormal = value;
            }
        }

        internal virtual System.Windows.Forms.DataGridView dgvTextsFontsNormal
        {
            get
            {
                return _dgvTextsFontsNormal;
            }

            [System.Diagnostics.DebuggerNonUserCode()]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                _dgvTextsFontsNormal = value;
            }
        }

        internal virtual System.Windows.Forms.GroupBox grpSymbolsNormal
        {
            get
            {
                return _grpSymbolsNormal;
            }

            [System.Diagnostics.DebuggerNonUserCode()]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                _grpSymbolsNormal = value;
            }
        }

        internal virtual System.Windows.Forms.DataGridView dgvSymbolsNormal
        {
            get
            {
                return _dgvSymbolsNormal;
            }

            [System.Diagnostics.DebuggerNonUserCode()]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                _dgvSymbolsNormal = value;
            }
        }

        internal virtual System.Windows.Forms.GroupBox grpBlinkNormal
        {
            get
            {
                return _grpBlinkNormal;
            }

            [System.Diagnostics.DebuggerNonUserCode()]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                _grpBlinkNormal = value;
            }
        }

        internal virtual System.Windows.Forms.DataGridView dgvBlinkNormal
        {
            get
            {
                return _dgvBlinkNormal;
            }

            [System.Diagnostics.DebuggerNonUserCode()]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                _dgvBlinkNormal = value;
            }
        }

        internal virtual System.Windows.Forms.GroupBox grpColorsNormal
        {
            get
            {
                return _grpColorsNormal;
            }

            [System.Diagnostics.DebuggerNonUserCode()]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                _grpColorsNormal = value;
            }
        }

        internal virtual System.Windows.Forms.DataGridView dgvColorsNormal
        {
            get
            {
                return _dgvColorsNormal;
            }

            [System.Diagnostics.DebuggerNonUserCode()]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                _dgvColorsNormal = value;
            }
        }

        internal virtual System.Windows.Forms.TabPage tabMouseOver
        {
            get
            {
                return _tabMouseOver;
            }

            [System.Diagnostics.DebuggerNonUserCode()]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                _tabMouseOver = value;
            }
        }

        internal virtual System.Windows.Forms.ComboBox cmbTextImageRelationNormal
        {
            get
            {
                return _cmbTextImageRelationNormal;
            }

            [System.Diagnostics.DebuggerNonUserCode()]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                _cmbTextImageRelationNormal = value;
            }
        }

        internal virtual System.Windows.Forms.ComboBox cmbImageLayoutNormal
        {
            get
            {
                return _cmbImageLayoutNormal;
            }

            [System.Diagnostics.DebuggerNonUserCode()]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                _cmbImageLayoutNormal = value;
            }
        }

        internal virtual System.Windows.Forms.NumericUpDown nudSymbolXNormal
        {
            get
            {
                return _nudSymbolXNormal;
            }

            [System.Diagnostics.DebuggerNonUserCode()]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                _nudSymbolXNormal = value;
            }
        }

        internal virtual System.Windows.Forms.GroupBox grpGradientNormal
        {
            get
            {
                return _grpGradientNormal;
            }

            [System.Diagnostics.DebuggerNonUserCode()]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                _grpGradientNormal = value;
            }
        }

        internal virtual System.Windows.Forms.ComboBox cmbGradientNormal
        {
            get
            {
                return _cmbGradientNormal;
            }

            [System.Diagnostics.DebuggerNonUserCode()]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                _cmbGradientNormal = value;
            }
        }

        internal virtual System.Windows.Forms.Label Label2
        {
            get
            {
                return _Label2;
            }

            [System.Diagnostics.DebuggerNonUserCode()]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                _Label2 = value;
            }
        }

        internal virtual System.Windows.Forms.Label Label1
        {
            get
            {
                return _Label1;
            }

            [System.Diagnostics.DebuggerNonUserCode()]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                _Label1 = value;
            }
        }

        internal virtual System.Windows.Forms.NumericUpDown nudTextYNormal
        {
            get
            {
                return _nudTextYNormal;
            }

            [System.Diagnostics.DebuggerNonUserCode()]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                _nudTextYNormal = value;
            }
        }

        internal virtual System.Windows.Forms.Label Label3
        {
            get
            {
                return _Label3;
            }

            [System.Diagnostics.DebuggerNonUserCode()]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                _Label3 = value;
            }
        }

        internal virtual System.Windows.Forms.Label Label4
        {
            get
            {
                return _Label4;
            }

            [System.Diagnostics.DebuggerNonUserCode()]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                _Label4 = value;
            }
        }

        internal virtual System.Windows.Forms.NumericUpDown nudTextXNormal
        {
            get
            {
                return _nudTextXNormal;
            }

            [System.Diagnostics.DebuggerNonUserCode()]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                _nudTextXNormal = value;
            }
        }

        internal virtual System.Windows.Forms.NumericUpDown nudSymbolYNormal
        {
            get
            {
                return _nudSymbolYNormal;
            }

            [System.Diagnostics.DebuggerNonUserCode()]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                _nudSymbolYNormal = value;
            }
        }

        internal virtual System.Windows.Forms.GroupBox grpTextsFontsMouseOver
        {
            get
            {
                return _grpTextsFontsMouseOver;
            }

            [System.Diagnostics.DebuggerNonUserCode()]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                _grpTextsFontsMouseOver = value;
            }
        }

        internal virtual System.Windows.Forms.DataGridView dgvTextsFontsMouseOver
        {
            get
            {
                return _dgvTextsFontsMouseOver;
            }

            [System.Diagnostics.DebuggerNonUserCode()]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                _dgvTextsFontsMouseOver = value;
            }
        }

        internal virtual System.Windows.Forms.GroupBox grpSymbolsMouseOver
        {
            get
            {
                return _grpSymbolsMouseOver;
            }

            [System.Diagnostics.DebuggerNonUserCode()]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                _grpSymbolsMouseOver = value;
            }
        }

        internal virtual System.Windows.Forms.DataGridView dgvSymbolsMouseOver
        {
            get
            {
                return _dgvSymbolsMouseOver;
            }

            [System.Diagnostics.DebuggerNonUserCode()]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                _dgvSymbolsMouseOver = value;
            }
        }

        internal virtual System.Windows.Forms.GroupBox grpBlinkMouseOver
        {
            get
            {
                return _grpBlinkMouseOver;
            }

            [System.Diagnostics.DebuggerNonUserCode()]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                _grpBlinkMouseOver = value;
            }
        }

        internal virtual System.Windows.Forms.DataGridView dgvBlinkMouseOver
        {
            get
            {
                return _dgvBlinkMouseOver;
            }

            [System.Diagnostics.DebuggerNonUserCode()]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                _dgvBlinkMouseOver = value;
            }
        }

        internal virtual System.Windows.Forms.GroupBox grpColorsMouseOver
        {
            get
            {
                return _grpColorsMouseOver;
            }

            [System.Diagnostics.DebuggerNonUserCode()]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                _grpColorsMouseOver = value;
            }
        }

        internal virtual System.Windows.Forms.DataGridView dgvColorsMouseOver
        {
            get
            {
                return _dgvColorsMouseOver;
            }

            [System.Diagnostics.DebuggerNonUserCode()]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                _dgvColorsMouseOver = value;
            }
        }

        internal virtual System.Windows.Forms.GroupBox grpTextsFontsMouseDown
        {
            get
            {
                return _grpTextsFontsMouseDown;
            }

            [System.Diagnostics.DebuggerNonUserCode()]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                _grpTextsFontsMouseDown = value;
            }
        }

        internal virtual System.Windows.Forms.DataGridView dgvTextsFontsMouseDown
        {
            get
            {
                return _dgvTextsFontsMouseDown;
            }

            [System.Diagnostics.DebuggerNonUserCode()]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                _dgvTextsFontsMouseDown = value;
            }
        }

        internal virtual System.Windows.Forms.GroupBox grpSymbolsMouseDown
        {
            get
            {
                return _grpSymbolsMouseDown;
            }

            [System.Diagnostics.DebuggerNonUserCode()]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                _grpSymbolsMouseDown = value;
            }
        }

        internal virtual System.Windows.Forms.DataGridView dgvSymbolsMouseDown
        {
            get
            {
                return _dgvSymbolsMouseDown;
            }

            [System.Diagnostics.DebuggerNonUserCode()]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                _dgvSymbolsMouseDown = value;
            }
        }

        internal virtual System.Windows.Forms.GroupBox grpBlinkMouseDown
        {
            get
            {
                return _grpBlinkMouseDown;
            }

            [System.Diagnostics.DebuggerNonUserCode()]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                _grpBlinkMouseDown = value;
            }
        }

        internal virtual System.Windows.Forms.DataGridView dgvBlinkMouseDown
        {
            get
            {
                return _dgvBlinkMouseDown;
            }

            [System.Diagnostics.DebuggerNonUserCode()]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                _dgvBlinkMouseDown = value;
            }
        }

        internal virtual System.Windows.Forms.GroupBox grpColorsMouseDown
        {
            get
            {
                return _grpColorsMouseDown;
            }

            [System.Diagnostics.DebuggerNonUserCode()]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                _grpColorsMouseDown = value;
            }
        }

        internal virtual System.Windows.Forms.DataGridView dgvColorsMouseDown
        {
            get
            {
                return _dgvColorsMouseDown;
            }

            [System.Diagnostics.DebuggerNonUserCode()]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                _dgvColorsMouseDown = value;
            }
        }

        internal virtual System.Windows.Forms.GroupBox grpGradientMouseOver
        {
            get
            {
                return _grpGradientMouseOver;
            }

            [System.Diagnostics.DebuggerNonUserCode()]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                _grpGradientMouseOver = value;
            }
        }

        internal virtual System.Windows.Forms.ComboBox cmbGradientMouseOver
        {
            get
            {
                return _cmbGradientMouseOver;
            }

            [System.Diagnostics.DebuggerNonUserCode()]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                _cmbGradientMouseOver = value;
            }
        }

        internal virtual System.Windows.Forms.GroupBox grpTextLocationMouseOver
        {
            get
            {
                return _grpTextLocationMouseOver;
            }

            [System.Diagnostics.DebuggerNonUserCode()]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                _grpTextLocationMouseOver = value;
            }
        }

        internal virtual System.Windows.Forms.NumericUpDown nudTextYMouseOver
        {
            get
            {
                return _nudTextYMouseOver;
            }

            [System.Diagnostics.DebuggerNonUserCode()]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                _nudTextYMouseOver = value;
            }
        }

        internal virtual System.Windows.Forms.Label Label5
        {
            get
            {
                return _Label5;
            }

            [System.Diagnostics.DebuggerNonUserCode()]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                _Label5 = value;
            }
        }

        internal virtual System.Windows.Forms.Label Label6
        {
            get
            {
                return _Label6;
            }

            [System.Diagnostics.DebuggerNonUserCode()]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                _Label6 = value;
            }
        }

        internal virtual System.Windows.Forms.NumericUpDown nudTextXMouseOver
        {
            get
            {
                return _nudTextXMouseOver;
            }

            [System.Diagnostics.DebuggerNonUserCode()]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                _nudTextXMouseOver = value;
            }
        }

        internal virtual System.Windows.Forms.GroupBox grpSymbolLocationMouseOver
        {
            get
            {
                return _grpSymbolLocationMouseOver;
            }

            [System.Diagnostics.DebuggerNonUserCode()]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                _grpSymbolLocationMouseOver = value;
            }
        }

        internal virtual System.Windows.Forms.NumericUpDown nudSymbolYMouseOver
        {
            get
            {
                return _nudSymbolYMouseOver;
            }

            [System.Diagnostics.DebuggerNonUserCode()]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                _nudSymbolYMouseOver = value;
            }
        }

        internal virtual System.Windows.Forms.Label Label7
        {
            get
            {
                return _Label7;
            }

            [System.Diagnostics.DebuggerNonUserCode()]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                _Label7 = value;
            }
        }

        internal virtual System.Windows.Forms.Label Label8
        {
            get
            {
                return _Label8;
            }

            [System.Diagnostics.DebuggerNonUserCode()]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                _Label8 = value;
            }
        }

        internal virtual System.Windows.Forms.NumericUpDown nudSymbolXMouseOver
        {
            get
            {
                return _nudSymbolXMouseOver;
            }

            [System.Diagnostics.DebuggerNonUserCode()]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                _nudSymbolXMouseOver = value;
            }
        }

        internal virtual System.Windows.Forms.GroupBox grpTextImageRelationMouseOver
        {
            get
            {
                return _grpTextImageRelationMouseOver;
            }

            [System.Diagnostics.DebuggerNonUserCode()]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                _grpTextImageRelationMouseOver = value;
            }
        }

        internal virtual System.Windows.Forms.ComboBox cmbTextImageRelationMouseOver
        {
            get
            {
                return _cmbTextImageRelationMouseOver;
            }

            [System.Diagnostics.DebuggerNonUserCode()]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                _cmbTextImageRelationMouseOver = value;
            }
        }

        internal virtual System.Windows.Forms.GroupBox grpImageLayoutMouseOver
        {
            get
            {
                return _grpImageLayoutMouseOver;
            }

            [System.Diagnostics.DebuggerNonUserCode()]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                _grpImageLayoutMouseOver = value;
            }
        }

        internal virtual System.Windows.Forms.ComboBox cmbImageLayoutMouseOver
        {
            get
            {
                return _cmbImageLayoutMouseOver;
            }

            [System.Diagnostics.DebuggerNonUserCode()]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                _cmbImageLayoutMouseOver = value;
            }
        }

        internal virtual System.Windows.Forms.GroupBox grpGradientMouseDown
        {
            get
            {
                return _grpGradientMouseDown;
            }

            [System.Diagnostics.DebuggerNonUserCode()]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                _grpGradientMouseDown = value;
            }
        }

        internal virtual System.Windows.Forms.ComboBox cmbGradientMouseDown
        {
            get
            {
                return _cmbGradientMouseDown;
            }

            [System.Diagnostics.DebuggerNonUserCode()]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                _cmbGradientMouseDown = value;
            }
        }

        internal virtual System.Windows.Forms.GroupBox grpTextLocationMouseDown
        {
            get
            {
                return _grpTextLocationMouseDown;
            }

            [System.Diagnostics.DebuggerNonUserCode()]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                _grpTextLocationMouseDown = value;
            }
        }

        internal virtual System.Windows.Forms.NumericUpDown nudTextYMouseDown
        {
            get
            {
                return _nudTextYMouseDown;
            }

            [System.Diagnostics.DebuggerNonUserCode()]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                _nudTextYMouseDown = value;
            }
        }

        internal virtual System.Windows.Forms.Label Label9
        {
            get
            {
                return _Label9;
            }

            [System.Diagnostics.DebuggerNonUserCode()]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                _Label9 = value;
            }
        }

        internal virtual System.Windows.Forms.Label Label10
        {
            get
            {
                return _Label10;
            }

            [System.Diagnostics.DebuggerNonUserCode()]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                _Label10 = value;
            }
        }

        internal virtual System.Windows.Forms.NumericUpDown nudTextXMouseDown
        {
            get
            {
                return _nudTextXMouseDown;
            }

            [System.Diagnostics.DebuggerNonUserCode()]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                _nudTextXMouseDown = value;
            }
        }

        internal virtual System.Windows.Forms.GroupBox grpSymbolLocationMouseDown
        {
            get
            {
                return _grpSymbolLocationMouseDown;
            }

            [System.Diagnostics.DebuggerNonUserCode()]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                _grpSymbolLocationMouseDown = value;
            }
        }

        internal virtual System.Windows.Forms.NumericUpDown nudSymbolYMouseDown
        {
            get
            {
                return _nudSymbolYMouseDown;
            }

            [System.Diagnostics.DebuggerNonUserCode()]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                _nudSymbolYMouseDown = value;
            }
        }

        internal virtual System.Windows.Forms.Label Label11
        {
            get
            {
                return _Label11;
            }

            [System.Diagnostics.DebuggerNonUserCode()]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                _Label11 = value;
            }
        }

        internal virtual System.Windows.Forms.Label Label12
        {
            get
            {
                return _Label12;
            }

            [System.Diagnostics.DebuggerNonUserCode()]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                _Label12 = value;
            }
        }

        internal virtual System.Windows.Forms.NumericUpDown nudSymbolXMouseDown
        {
            get
            {
                return _nudSymbolXMouseDown;
            }

            [System.Diagnostics.DebuggerNonUserCode()]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                _nudSymbolXMouseDown = value;
            }
        }

        internal virtual System.Windows.Forms.GroupBox grpTextImageRelationMouseDown
        {
            get
            {
                return _grpTextImageRelationMouseDown;
            }

            [System.Diagnostics.DebuggerNonUserCode()]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                _grpTextImageRelationMouseDown = value;
            }
        }

        internal virtual System.Windows.Forms.ComboBox cmbTextImageRelationMouseDown
        {
            get
            {
                return _cmbTextImageRelationMouseDown;
            }

            [System.Diagnostics.DebuggerNonUserCode()]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                _cmbTextImageRelationMouseDown = value;
            }
        }

        internal virtual System.Windows.Forms.GroupBox grpImageLayoutMouseDown
        {
            get
            {
                return _grpImageLayoutMouseDown;
            }

            [System.Diagnostics.DebuggerNonUserCode()]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                _grpImageLayoutMouseDown = value;
            }
        }

        internal virtual System.Windows.Forms.ComboBox cmbImageLayoutMouseDown
        {
            get
            {
                return _cmbImageLayoutMouseDown;
            }

            [System.Diagnostics.DebuggerNonUserCode()]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                _cmbImageLayoutMouseDown = value;
            }
        }

        internal virtual System.Windows.Forms.GroupBox GroupBox2
        {
            get
            {
                return _GroupBox2;
            }

            [System.Diagnostics.DebuggerNonUserCode()]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                _GroupBox2 = value;
            }
        }

        internal virtual System.Windows.Forms.GroupBox GroupBox1
        {
            get
            {
                return _GroupBox1;
            }

            [System.Diagnostics.DebuggerNonUserCode()]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                _GroupBox1 = value;
            }
        }

        internal virtual System.Windows.Forms.NumericUpDown nudSymbolHMouseDown
        {
            get
            {
                return _nudSymbolHMouseDown;
            }

            [System.Diagnostics.DebuggerNonUserCode()]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                _nudSymbolHMouseDown = value;
            }
        }

        internal virtual System.Windows.Forms.Label Label15
        {
            get
            {
                return _Label15;
            }

            [System.Diagnostics.DebuggerNonUserCode()]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                _Label15 = value;
            }
        }

        internal virtual System.Windows.Forms.Label Label16
        {
            get
            {
                return _Label16;
            }

            [System.Diagnostics.DebuggerNonUserCode()]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                _Label16 = value;
            }
        }

        internal virtual System.Windows.Forms.NumericUpDown nudSymbolWMouseDown
        {
            get
            {
                return _nudSymbolWMouseDown;
            }

            [System.Diagnostics.DebuggerNonUserCode()]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                _nudSymbolWMouseDown = value;
            }
        }

        internal virtual System.Windows.Forms.NumericUpDown nudSymbolHMouseOver
        {
            get
            {
                return _nudSymbolHMouseOver;
            }

            [System.Diagnostics.DebuggerNonUserCode()]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                _nudSymbolHMouseOver = value;
            }
        }

        internal virtual System.Windows.Forms.Label Label13
        {
            get
            {
                return _Label13;
            }

            [System.Diagnostics.DebuggerNonUserCode()]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                _Label13 = value;
            }
        }

        internal virtual System.Windows.Forms.Label Label14
        {
            get
            {
                return _Label14;
            }

            [System.Diagnostics.DebuggerNonUserCode()]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                _Label14 = value;
            }
        }

        internal virtual System.Windows.Forms.NumericUpDown nudSymbolWMouseOver
        {
            get
            {
                return _nudSymbolWMouseOver;
            }

            [System.Diagnostics.DebuggerNonUserCode()]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                _nudSymbolWMouseOver = value;
            }
        }

        internal virtual System.Windows.Forms.NumericUpDown nudSymbolHNormal
        {
            get
            {
                return _nudSymbolHNormal;
            }

            [System.Diagnostics.DebuggerNonUserCode()]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                _nudSymbolHNormal = value;
            }
        }

        internal virtual System.Windows.Forms.Label Label17
        {
            get
            {
                return _Label17;
            }

            [System.Diagnostics.DebuggerNonUserCode()]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                _Label17 = value;
            }
        }

        internal virtual System.Windows.Forms.Label Label18
        {
            get
            {
                return _Label18;
            }

            [System.Diagnostics.DebuggerNonUserCode()]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                _Label18 = value;
            }
        }

        internal virtual System.Windows.Forms.NumericUpDown nudSymbolWNormal
        {
            get
            {
                return _nudSymbolWNormal;
            }

            [System.Diagnostics.DebuggerNonUserCode()]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                _nudSymbolWNormal = value;
            }
        }

        internal virtual System.Windows.Forms.GroupBox grpShapeNormal
        {
            get
            {
                return _grpShapeNormal;
            }

            [System.Diagnostics.DebuggerNonUserCode()]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                _grpShapeNormal = value;
            }
        }

        internal virtual System.Windows.Forms.DataGridView dgvShapeNormal
        {
            get
            {
                return _dgvShapeNormal;
            }

            [System.Diagnostics.DebuggerNonUserCode()]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                _dgvShapeNormal = value;
            }
        }

        internal virtual System.Windows.Forms.GroupBox grpAusrichtungNormal
        {
            get
            {
                return _grpAusrichtungNormal;
            }

            [System.Diagnostics.DebuggerNonUserCode()]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                _grpAusrichtungNormal = value;
            }
        }

        internal virtual System.Windows.Forms.ComboBox cmbAusrichtungNormal
        {
            get
            {
                return _cmbAusrichtungNormal;
            }

            [System.Diagnostics.DebuggerNonUserCode()]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                _cmbAusrichtungNormal = value;
            }
        }

        internal virtual System.Windows.Forms.GroupBox grpWinkelNormal
        {
            get
            {
                return _grpWinkelNormal;
            }

            [System.Diagnostics.DebuggerNonUserCode()]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                _grpWinkelNormal = value;
            }
        }
    }
}
