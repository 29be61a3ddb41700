using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Runtime.CompilerServices;
using System.Windows.Forms;
using Microsoft.VisualBasic.CompilerServices;
namespace ValvoTra
{
    public partial class frmDarstellungV9 : System.Windows.Forms.Form
    {
        #region "Form Constructor"
        /// <summary>
        /// Creates the appearance dialog for the given switch fields.
        /// </summary>
        /// <param name="fields">List with LANNETEC-visualization-elements</param>
        public frmDarstellungV9(List<Feld> fields)
        {
            this.FormClosing += new System.Windows.Forms.FormClosingEventHandler(this.frmDarstellungV9_FormClosing);
            this.Load += new System.EventHandler(this.frmDarstellungV9_Load);
            this.KeyDown += new System.Windows.Forms.KeyEventHandler(this.frmDarstellungV9_KeyDown);
            this.KeyUp += new System.Windows.Forms.KeyEventHandler(this.frmDarstellungV9_KeyUp);
            _BlinkYesImage = (Image)My.Resources.Resources.btnOK_24;
            _BlinkNoImage = (Image)My.Resources.Resources._24_em_cross;

            //Dieser Aufruf ist für den Designer erforderlich.
            InitializeComponent();

            //Fügen Sie alle Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.
            if (CheckFields(fields))
            {
                _fields = fields;
                this._fieldShapes = new string[] { GlobalFile.Language.GetString("*FieldShape_Rectangle"),
                                                         GlobalFile.Language.GetString("*FieldShape_Ellipse"),
                                                         GlobalFile.Language.GetString("*FieldShape_TrianglePikeUp"),
                                                         GlobalFile.Language.GetString("*FieldShape_TrianglePikeDown"),
                                                         GlobalFile.Language.GetString("*FieldShape_TrianglePikeLeft"),
                                                         GlobalFile.Language.GetString("*FieldShape_TrianglePikeRight"),
                                                         GlobalFile.Language.GetString("*FieldShape_Octagon"),
                                                         GlobalFile.Language.GetString("*FieldShape_Diamond"),
                                                         GlobalFile.Language.GetString("*FieldShape_LeftArrow"),
                                                         GlobalFile.Language.GetString("*FieldShape_RightArrow"),
                                                         GlobalFile.Language.GetString("*FieldShape_UpArrow"),
                                                         GlobalFile.Language.GetString("*FieldShape_DownArrow")
                                                         };
                InitComboBoxes();
                InitNumericUpDownBoxes();
                InitDataGrids();
                InitCheckBoxes();
                LoadStyles();
            }
            else
            {
                btnOK.Enabled = false;
            }
        }

        private bool CheckFields(List<Feld> fields)
        {
            if (fields != null)
            {
                foreach (Feld field in fields)
                {
                    // DevNote: Not very elegant, but Feld_Schalter_V9 derives from
                    // Feld_Schalter. Searching for this class would cause at least
                    // one Feld_Schalter -Instance. That's why we explicitly search
                    // for Feld_Schalter_V9.-
                    if (!(field is Feld_Schalter_V9))
                    {
                        return false;
                    }
                }
                return true;
            }

            return true;
        }

        private void InitDataGrids()
        {
            if ((_fields != null) && (_fields.Count > 0))
            {
                bool AllFieldsOfSameType = true;
                // --Assume first field is also the last field-- in curent version all selected fields have the same type
                if (AllFieldsOfSameType == (_fields[0] is Feld_Schalter_V9))
                {
                    Feld_Schalter_V9 feld = (Feld_Schalter_V9)_fields[0];

                    dgvColorsNormal.ColumnCount = feld[0].StateCount;
                    dgvColorsNormal.RowCount = 3;
                    dgvBlinkNormal.ColumnCount = feld[0].StateCount;
                    dgvBlinkNormal.RowCount = 1;
                    int i = 0;
                    int loopTo = feld[0].StateCount - 1;
                    for (i = 0; i <= loopTo; i++)
                        dgvShapeNormal.Columns.Add(new DataGridViewComboBoxColumn());
                    dgvShapeNormal.RowCount = 1;
                    dgvSymbolsNormal.ColumnCount = feld[0].StateCount;
                    dgvSymbolsNormal.RowCount = 1;

                    foreach (DataGridViewColumn column in dgvSymbolsNormal.Columns)
                        column.MinimumWidth = 64;
                    dgvTextsFontsNormal.ColumnCount = feld[0].StateCount + 1;
                    dgvTextsFontsNormal.RowCount = (int)GlobalFile.glbProject.LanguageCount;

                    foreach (DataGridViewColumn column in dgvTextsFontsNormal.Columns)
                        column.MinimumWidth = 64;
                    dgvColorsMouseOver.ColumnCount = feld[1].StateCount;
                    dgvColorsMouseOver.RowCount = 3;
                    dgvBlinkMouseOver.ColumnCount = feld[1].StateCount;
                    dgvBlinkMouseOver.RowCount = 1;
                    dgvSymbolsMouseOver.ColumnCount = feld[1].StateCount;
                    dgvSymbolsMouseOver.RowCount = 1;

                    foreach (DataGridViewColumn column in dgvSymbolsMouseOver.Columns)
                        column.MinimumWidth = 64;
                    dgvTextsFontsMouseOver.ColumnCount = feld[1].StateCount + 1;
                    dgvTextsFontsMouseOver.RowCount = (int)GlobalFile.glbProject.LanguageCount;

                    foreach (DataGridViewColumn column in dgvTextsFontsMouseOver.Columns)
                        column.MinimumWidth = 64;
                    dgvColorsMouseDown.ColumnCount = feld[2].StateCount;
                    dgvColorsMouseDown.RowCount = 3;
                    dgvBlinkMouseDown.ColumnCount = feld[2].StateCount;
                    dgvBlinkMouseDown.RowCount = 1;
                    dgvSymbolsMouseDown.ColumnCount = feld[2].StateCount;
                    dgvSymbolsMouseDown.RowCount = 1;

                    foreach (DataGridViewColumn column in dgvSymbolsMouseDown.Columns)
                        column.MinimumWidth = 64;
                    dgvTextsFontsMouseDown.ColumnCount = feld[2].StateCount + 1;
                    dgvTextsFontsMouseDown.RowCount = (int)GlobalFile.glbProject.LanguageCount;

                    foreach (DataGridViewColumn column in dgvTextsFontsMouseDown.Columns)
                        column.MinimumWidth = 64;

                    int i2 = 0;
                    int loopTo1 = feld[0].StateCount - 1;
                    for (i2 = 0; i2 <= loopTo1; i2++)
                    {
                        dgvColorsNormal.Columns[i2].SortMode = DataGridViewColumnSortMode.NotSortable;
                        dgvSymbolsNormal.Columns[i2].SortMode = DataGridViewColumnSortMode.NotSortable;
                        dgvSymbolsNormal[i2, 0] = new DataGridViewImageButtonCell(My.Resources.Resources._24_em_cross);
                        dgvSymbolsNormal[i2, 0].Value = My.Resources.Resources.NoSymbol;
                        dgvTextsFontsNormal.Columns[i2].SortMode = DataGridViewColumnSortMode.NotSortable;
                        dgvTextsFontsNormal[i2, 0] = new DataGridViewTextBoxButtonCell(My.Resources.Resources._24_em_cross);
                        dgvBlinkNormal.Columns[i2].SortMode = DataGridViewColumnSortMode.NotSortable;
                        dgvBlinkNormal[i2, 0] = new DataGridViewImageCell();
                        dgvBlinkNormal[i2, 0].Value = _BlinkNoImage;
                        dgvShapeNormal.Columns[i2].SortMode = DataGridViewColumnSortMode.NotSortable;
                        ((DataGridViewComboBoxColumn)dgvShapeNormal.Columns[i2]).DisplayStyleForCurrentCellOnly = true;
                        ((DataGridViewComboBoxCell)dgvShapeNormal[i2, 0]).Items.AddRange(_fieldShapes);
                    }

                    int i3 = 0;
                    int loopTo2 = feld[1].StateCount - 1;
                    for (i3 = 0; i3 <= loopTo2; i3++)
                    {
                        dgvColorsMouseOver.Columns[i3].SortMode = DataGridViewColumnSortMode.NotSortable;
                        dgvSymbolsMouseOver.Columns[i3].SortMode = DataGridViewColumnSortMode.NotSortable;
                        dgvSymbolsMouseOver[i3, 0] = new DataGridViewImageButtonCell(My.Resources.Resources._24_em_cross);
                        dgvSymbolsMouseOver[i3, 0].Value = My.Resources.Resources.NoSymbol;
                        dgvTextsFontsMouseOver.Columns[i3].SortMode = DataGridViewColumnSortMode.NotSortable;
                        dgvTextsFontsMouseOver[i3, 0] = new DataGridViewTextBoxButtonCell(My.Resources.Resources._24_em_cross);
                        dgvBlinkMouseOver.Columns[i3].SortMode = DataGridViewColumnSortMode.NotSortable;
                        dgvBlinkMouseOver[i3, 0] = new DataGridViewImageCell();
                        dgvBlinkMouseOver[i3, 0].Value = _BlinkNoImage;
                    }

                    int i4 = 0;
                    int loopTo3 = feld[2].StateCount - 1;
                    for (i4 = 0; i4 <= loopTo3; i4++)
                    {
                        dgvColorsMouseDown.Columns[i4].SortMode = DataGridViewColumnSortMode.NotSortable;
                        dgvSymbolsMouseDown.Columns[i4].SortMode = DataGridViewColumnSortMode.NotSortable;
                        dgvSymbolsMouseDown[i4, 0] = new DataGridViewImageButtonCell(My.Resources.Resources._24_em_cross);
                        dgvSymbolsMouseDown[i4, 0].Value = My.Resources.Resources.NoSymbol;
                        dgvTextsFontsMouseDown.Columns[i4].SortMode = DataGridViewColumnSortMode.NotSortable;
                        dgvTextsFontsMouseDown[i4, 0] = new DataGridViewTextBoxButtonCell(My.Resources.Resources._24_em_cross);
                        dgvBlinkMouseDown.Columns[i4].SortMode = DataGridViewColumnSortMode.NotSortable;
                        dgvBlinkMouseDown[i4, 0] = new DataGridViewImageCell();
                        dgvBlinkMouseDown[i4, 0].Value = _BlinkNoImage;
                    }

                    dgvTextsFontsNormal.Columns[dgvTextsFontsNormal.ColumnCount - 1].SortMode = DataGridViewColumnSortMode.NotSortable;
                    dgvTextsFontsMouseOver.Columns[dgvTextsFontsMouseOver.ColumnCount - 1].SortMode = DataGridViewColumnSortMode.NotSortable;
                    dgvTextsFontsMouseDown.Columns[dgvTextsFontsMouseDown.ColumnCount - 1].SortMode = DataGridViewColumnSortMode.NotSortable;

                    dgvColorsNormal.CellMouseUp += SelectColor;
                    dgvColorsMouseOver.CellMouseUp += SelectColor;
                    dgvColorsMouseDown.CellMouseUp += SelectColor;

                    dgvColorsNormal.MouseWheel += SelectColorMouseWheel;
                    dgvColorsMouseOver.MouseWheel += SelectColorMouseWheel;
                    dgvColorsMouseDown.MouseWheel += SelectColorMouseWheel;
                    dgvBlinkNormal.CellMouseUp += SetBlink;
                    dgvBlinkMouseOver.CellMouseUp += SetBlink;
                    dgvBlinkMouseDown.CellMouseUp += SetBlink;

                    dgvShapeNormal.CellMouseUp += SetShape;

                    int i5 = 0;
                    int loopTo4 = feld[0].StateCount - 1;
                    for (i5 = 0; i5 <= loopTo4; i5++)
                    {
                        ((DataGridViewImageButtonCell)dgvSymbolsNormal[i5, 0]).ImageOrButtonMouseUp += DGVImageButtonCellClicked_Normal;
                        ((DataGridViewTextBoxButtonCell)dgvTextsFontsNormal[i5, 0]).TextOrButtonMouseUp += DGVTextBoxButtonCellClicked_Normal;
                    }

                    int i6 = 0;
                    int loopTo5 = feld[1].StateCount - 1;
                    for (i6 = 0; i6 <= loopTo5; i6++)
                    {
                        ((DataGridViewImageButtonCell)dgvSymbolsMouseOver[i6, 0]).ImageOrButtonMouseUp += DGVImageButtonCellClicked_MouseOver;
                        ((DataGridViewTextBoxButtonCell)dgvTextsFontsMouseOver[i6, 0]).TextOrButtonMouseUp += DGVTextBoxButtonCellClicked_MouseOver;
                    }

                    int i7 = 0;
                    int loopTo6 = feld[2].StateCount - 1;
                    for (i7 = 0; i7 <= loopTo6; i7++)
                    {
                        ((DataGridViewImageButtonCell)dgvSymbolsMouseDown[i7, 0]).ImageOrButtonMouseUp += DGVImageButtonCellClicked_MouseDown;
                        ((DataGridViewTextBoxButtonCell)dgvTextsFontsMouseDown[i7, 0]).TextOrButtonMouseUp += DGVTextBoxButtonCellClicked_MouseDown;
                    }

                    dgvTextsFontsNormal.CellMouseUp += ChangeFont;
                    dgvTextsFontsMouseOver.CellMouseUp += ChangeFont;
                    dgvTextsFontsMouseDown.CellMouseUp += ChangeFont;
                }
            }
        }

        private void InitCheckBoxes()
        {
            chkTransparentNormal.CheckedChanged += CheckBoxValueChanged;
            chkTransparentMouseOver.CheckedChanged += CheckBoxValueChanged;
            chkTransparentMouseDown.CheckedChanged += CheckBoxValueChanged;
        }

        private void InitComboBoxes()
        {
            this._imageLayouts = new string[] { GlobalFile.Language.GetString("*FieldImageLayout_None"),
                                                      GlobalFile.Language.GetString("*FieldImageLayout_Stretch")
                                                      };
            this._textImageRelations = new string[] { GlobalFile.Language.GetString("*TextImageRelation_User"),
                                                            GlobalFile.Language.GetString("*TextImageRelation_ImageBeforeText"),
                                                            GlobalFile.Language.GetString("*TextImageRelation_ImageBehindText"),
                                                            GlobalFile.Language.GetString("*TextImageRelation_Overlay")
                                                            };
            this._gradients = new string[] { GlobalFile.Language.GetString("*FieldGradient_None"),
                                                   GlobalFile.Language.GetString("*FieldGradient_Horizontal"),
                                                   GlobalFile.Language.GetString("*FieldGradient_Vertical")
                                                   };
            this._angles = new string[] { GlobalFile.Language.GetString("*Winkel0Grad"),
                                                GlobalFile.Language.GetString("*Winkel90Grad"),
                                                GlobalFile.Language.GetString("*Winkel180Grad"),
                                                GlobalFile.Language.GetString("*Winkel270Grad")
                                                };
            this._alignments = new string[] { GlobalFile.Language.GetString("*LinksBündig"),
                                                    GlobalFile.Language.GetString("*Mittig"),
                                                    GlobalFile.Language.GetString("*RechtsBündig")
                                                    };
            cmbImageLayoutNormal.Items.AddRange(_imageLayouts);
            cmbImageLayoutMouseOver.Items.AddRange(_imageLayouts);
            cmbImageLayoutMouseDown.Items.AddRange(_imageLayouts);
            cmbTextImageRelationNormal.Items.AddRange(_textImageRelations);
            cmbTextImageRelationMouseOver.Items.AddRange(_textImageRelations);
            cmbTextImageRelationMouseDown.Items.AddRange(_textImageRelations);
            cmbGradientNormal.Items.AddRange(_gradients);
            cmbGradientMouseOver.Items.AddRange(_gradients);
            cmbGradientMouseDown.Items.AddRange(_gradients);
            cmbWinkelNormal.Items.AddRange(_angles);
            cmbWinkelMouseOver.Items.AddRange(_angles);
            cmbWinkelMouseDown.Items.AddRange(_angles);
            cmbAusrichtungNormal.Items.AddRange(_alignments);
            cmbAusrichtungMouseOver.Items.AddRange(_alignments);
            cmbAusrichtungMouseDown.Items.AddRange(_alignments);
            cmbImageLayoutNormal.SelectedIndexChanged += ComboBoxValueChanged;
            cmbImageLayoutMouseOver.SelectedIndexChanged += ComboBoxValueChanged;
            cmbImageLayoutMouseDown.SelectedIndexChanged += ComboBoxValueChanged;
            cmbTextImageRelationNormal.SelectedIndexChanged += ComboBoxValueChanged;
            cmbTextImageRelationMouseOver.SelectedIndexChanged += ComboBoxValueChanged;
            cmbTextImageRelationMouseDown.SelectedIndexChanged += ComboBoxValueChanged;
            cmbGradientNormal.SelectedIndexChanged += ComboBoxValueChanged;
            cmbGradientMouseOver.SelectedIndexChanged += ComboBoxValueChanged;
            cmbGradientMouseDown.SelectedIndexChanged += ComboBoxValueChanged;
            cmbWinkelNormal.SelectedIndexChanged += ComboBoxValueChanged;
            cmbWinkelMouseOver.SelectedIndexChanged += ComboBoxValueChanged;
            cmbWinkelMouseDown.SelectedIndexChanged += ComboBoxValueChanged;
            cmbAusrichtungNormal.SelectedIndexChanged += ComboBoxValueChanged;
            cmbAusrichtungMouseOver.SelectedIndexChanged += ComboBoxValueChanged;
            cmbAusrichtungMouseDown.SelectedIndexChanged += ComboBoxValueChanged;
        }

        private void InitNumericUpDownBoxes()
        {
            nudTextXNormal.ValueChanged += NumericUpDownChanged;
            nudTextYNormal.ValueChanged += NumericUpDownChanged;
            nudSymbolXNormal.ValueChanged += NumericUpDownChanged;
            nudSymbolYNormal.ValueChanged += NumericUpDownChanged;
            nudSymbolWNormal.ValueChanged += NumericUpDownChanged;
            nudSymbolHNormal.ValueChanged += NumericUpDownChanged;
            nudTextXMouseOver.ValueChanged += NumericUpDownChanged;
            nudTextYMouseOver.ValueChanged += NumericUpDownChanged;
            nudSymbolXMouseOver.ValueChanged += NumericUpDownChanged;
            nudSymbolYMouseOver.ValueChanged += NumericUpDownChanged;
            nudSymbolWMouseOver.ValueChanged += NumericUpDownChanged;
            nudSymbolHMouseOver.ValueChanged += NumericUpDownChanged;
            nudTextXMouseDown.ValueChanged += NumericUpDownChanged;
            nudTextYMouseDown.ValueChanged += NumericUpDownChanged;
            nudSymbolXMouseDown.ValueChanged += NumericUpDownChanged;
            nudSymbolYMouseDown.ValueChanged += NumericUpDownChanged;
            nudSymbolWMouseDown.ValueChanged += NumericUpDownChanged;
            nudSymbolHMouseDown.ValueChanged += NumericUpDownChanged;
        }
        #endregion
        #region "Erstellt von Windows Form-Designer"
        internal virtual System.Windows.Forms.ComboBox cmbWinkelNormal
        {
            get
            {
                return _cmbWinkelNormal;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _cmbWinkelNormal = value;
            }
        }
        internal virtual System.Windows.Forms.GroupBox grpAusrichtungMouseDown
        {
            get
            {
                return _grpAusrichtungMouseDown;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _grpAusrichtungMouseDown = value;
            }
        }
        internal virtual System.Windows.Forms.ComboBox cmbAusrichtungMouseDown
        {
            get
            {
                return _cmbAusrichtungMouseDown;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _cmbAusrichtungMouseDown = value;
            }
        }
        internal virtual System.Windows.Forms.GroupBox grpWinkelMouseDown
        {
            get
            {
                return _grpWinkelMouseDown;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _grpWinkelMouseDown = value;
            }
        }
        internal virtual System.Windows.Forms.ComboBox cmbWinkelMouseDown
        {
            get
            {
                return _cmbWinkelMouseDown;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _cmbWinkelMouseDown = value;
            }
        }
        internal virtual System.Windows.Forms.GroupBox grpAusrichtungMouseOver
        {
            get
            {
                return _grpAusrichtungMouseOver;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _grpAusrichtungMouseOver = value;
            }
        }
        internal virtual System.Windows.Forms.ComboBox cmbAusrichtungMouseOver
        {
            get
            {
                return _cmbAusrichtungMouseOver;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _cmbAusrichtungMouseOver = value;
            }
        }
        internal virtual System.Windows.Forms.GroupBox grpWinkelMouseOver
        {
            get
            {
                return _grpWinkelMouseOver;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _grpWinkelMouseOver = value;
            }
        }
        internal virtual System.Windows.Forms.ComboBox cmbWinkelMouseOver
        {
            get
            {
                return _cmbWinkelMouseOver;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _cmbWinkelMouseOver = value;
            }
        }
        internal virtual System.Windows.Forms.CheckBox chkTransparentNormal
        {
            get
            {
                return _chkTransparentNormal;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _chkTransparentNormal = value;
            }
        }
        internal virtual System.Windows.Forms.GroupBox grpTransparentNormal
        {
            get
            {
                return _grpTransparentNormal;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _grpTransparentNormal = value;
            }
        }
        internal virtual System.Windows.Forms.GroupBox grpTransparentMouseDown
        {
            get
            {
                return _grpTransparentMouseDown;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _grpTransparentMouseDown = value;
            }
        }
        internal virtual System.Windows.Forms.CheckBox chkTransparentMouseDown
        {
            get
            {
                return _chkTransparentMouseDown;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _chkTransparentMouseDown = value;
            }
        }
        internal virtual System.Windows.Forms.GroupBox grpTransparentMouseOver
        {
            get
            {
                return _grpTransparentMouseOver;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _grpTransparentMouseOver = value;
            }
        }
        internal virtual System.Windows.Forms.CheckBox chkTransparentMouseOver
        {
            get
            {
                return _chkTransparentMouseOver;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _chkTransparentMouseOver = value;
            }
        }
        #endregion
    }
}
