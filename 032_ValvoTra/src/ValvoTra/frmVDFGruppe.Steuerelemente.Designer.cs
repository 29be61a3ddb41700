using System;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using System.Windows.Forms;

namespace ValvoTra
{
    public partial class frmVDFGruppe : System.Windows.Forms.Form
    {

        internal virtual TabControl TabControl1
        {
            get
            {
                return _TabControl1;
            }
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                System.EventHandler value_SelectedIndexChanged = new System.EventHandler(TabControl1_SelectedIndexChanged);
                if (_TabControl1 != null)
                {
                    _TabControl1.SelectedIndexChanged -= value_SelectedIndexChanged;
                }

                _TabControl1 = value;
                if (_TabControl1 != null)
                {
                    _TabControl1.SelectedIndexChanged += value_SelectedIndexChanged;
                }
            }
        }
        internal virtual TabPage TabPage2
        {
            get
            {
                return _TabPage2;
            }
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                _TabPage2 = value;
            }
        }
        internal virtual TabPage tabNameList
        {
            get
            {
                return _tabNameList;
            }
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                _tabNameList = value;
            }
        }
        internal virtual DataGridView Name_List
        {
            get
            {
                return _Name_List;
            }
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                System.Windows.Forms.KeyEventHandler value_KeyDown = new System.Windows.Forms.KeyEventHandler(Name_List_KeyDown);
                System.Windows.Forms.DataGridViewCellValueEventHandler value_CellValuePushed = new System.Windows.Forms.DataGridViewCellValueEventHandler(NameList_CellValuePushed);
                System.Windows.Forms.DataGridViewCellValueEventHandler value_CellValueNeeded = new System.Windows.Forms.DataGridViewCellValueEventHandler(NameList_CellValueNeeded);
                System.Windows.Forms.DataGridViewCellPaintingEventHandler value_CellPainting = new System.Windows.Forms.DataGridViewCellPaintingEventHandler(Name_List_CellPainting);
                System.Windows.Forms.DataGridViewCellEventHandler value_CellClick = new System.Windows.Forms.DataGridViewCellEventHandler(Name_List_CellClick);
                System.Windows.Forms.DataGridViewCellMouseEventHandler value_CellMouseUp = new System.Windows.Forms.DataGridViewCellMouseEventHandler(Name_List_CellMouseUp);
                if (_Name_List != null)
                {
                    _Name_List.KeyDown -= value_KeyDown;
                    _Name_List.CellValuePushed -= value_CellValuePushed;
                    _Name_List.CellValueNeeded -= value_CellValueNeeded;
                    _Name_List.CellPainting -= value_CellPainting;
                    _Name_List.CellClick -= value_CellClick;
                    _Name_List.CellMouseUp -= value_CellMouseUp;
                }

                _Name_List = value;
                if (_Name_List != null)
                {
                    _Name_List.KeyDown += value_KeyDown;
                    _Name_List.CellValuePushed += value_CellValuePushed;
                    _Name_List.CellValueNeeded += value_CellValueNeeded;
                    _Name_List.CellPainting += value_CellPainting;
                    _Name_List.CellClick += value_CellClick;
                    _Name_List.CellMouseUp += value_CellMouseUp;
                }
            }
        }
        internal virtual SplitContainer splitVDF
        {
            get
            {
                return _splitVDF;
            }
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                _splitVDF = value;
            }
        }
        internal virtual ToolStrip tlsVDF
        {
            get
            {
                return _tlsVDF;
            }
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                _tlsVDF = value;
            }
        }
        internal virtual ToolStripLabel lblSearchVDF
        {
            get
            {
                return _lblSearchVDF;
            }
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                _lblSearchVDF = value;
            }
        }
        internal virtual ToolStripTextBox txtSearchVDF
        {
            get
            {
                return _txtSearchVDF;
            }
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                System.EventHandler value_TextChanged = new System.EventHandler(txtSearchVDF_TextChanged);
                if (_txtSearchVDF != null)
                {
                    _txtSearchVDF.TextChanged -= value_TextChanged;
                }

                _txtSearchVDF = value;
                if (_txtSearchVDF != null)
                {
                    _txtSearchVDF.TextChanged += value_TextChanged;
                }
            }
        }
        protected virtual ToolStripButton btnResetLine
        {
            get
            {
                return _btnResetLine;
            }
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                System.EventHandler value_Click = new System.EventHandler(btnReset_Click);
                if (_btnResetLine != null)
                {
                    _btnResetLine.Click -= value_Click;
                }

                _btnResetLine = value;
                if (_btnResetLine != null)
                {
                    _btnResetLine.Click += value_Click;
                }
            }
        }
        internal virtual ToolStripDropDownButton btnImportTexts
        {
            get
            {
                return _btnImportTexts;
            }
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                System.EventHandler value_DropDownOpening = new System.EventHandler(ImportierenToolStripMenuItem_DropDownOpening);
                if (_btnImportTexts != null)
                {
                    _btnImportTexts.DropDownOpening -= value_DropDownOpening;
                }

                _btnImportTexts = value;
                if (_btnImportTexts != null)
                {
                    _btnImportTexts.DropDownOpening += value_DropDownOpening;
                }
            }
        }
        internal virtual ToolStripMenuItem SiemensStep7ToolStripMenuItem1
        {
            get
            {
                return _SiemensStep7ToolStripMenuItem1;
            }
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                System.EventHandler value_Click = new System.EventHandler(SiemensStep7ToolStripMenuItem1_Click);
                if (_SiemensStep7ToolStripMenuItem1 != null)
                {
                    _SiemensStep7ToolStripMenuItem1.Click -= value_Click;
                }

                _SiemensStep7ToolStripMenuItem1 = value;
                if (_SiemensStep7ToolStripMenuItem1 != null)
                {
                    _SiemensStep7ToolStripMenuItem1.Click += value_Click;
                }
            }
        }
        internal virtual ToolStripMenuItem OPCBrowserToolStripMenuItem1
        {
            get
            {
                return _OPCBrowserToolStripMenuItem1;
            }
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                System.EventHandler value_Click = new System.EventHandler(OPCBrowserToolStripMenuItem1_Click);
                if (_OPCBrowserToolStripMenuItem1 != null)
                {
                    _OPCBrowserToolStripMenuItem1.Click -= value_Click;
                }

                _OPCBrowserToolStripMenuItem1 = value;
                if (_OPCBrowserToolStripMenuItem1 != null)
                {
                    _OPCBrowserToolStripMenuItem1.Click += value_Click;
                }
            }
        }
        internal virtual ToolStripMenuItem CodeSysToolStripMenuItem1
        {
            get
            {
                return _CodeSysToolStripMenuItem1;
            }
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                System.EventHandler value_Click = new System.EventHandler(CodeSysToolStripMenuItem1_Click);
                if (_CodeSysToolStripMenuItem1 != null)
                {
                    _CodeSysToolStripMenuItem1.Click -= value_Click;
                }

                _CodeSysToolStripMenuItem1 = value;
                if (_CodeSysToolStripMenuItem1 != null)
                {
                    _CodeSysToolStripMenuItem1.Click += value_Click;
                }
            }
        }
        internal virtual DataGridView dgvGroups
        {
            get
            {
                return _dgvGroups;
            }
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                System.EventHandler value_LostFocus = new System.EventHandler(Gruppe_Einzel_GotFocus);
                System.EventHandler value_GotFocus = new System.EventHandler(Gruppe_Einzel_GotFocus);
                System.Windows.Forms.DataGridViewCellPaintingEventHandler value_CellPainting = new System.Windows.Forms.DataGridViewCellPaintingEventHandler(dgvGroups_CellPainting);
                System.Windows.Forms.DataGridViewCellEventHandler value_CellEndEdit = new System.Windows.Forms.DataGridViewCellEventHandler(dgvGroups_CellEndEdit);
                System.Windows.Forms.MouseEventHandler value_MouseDown = new System.Windows.Forms.MouseEventHandler(dgvGroups_MouseDown);
                System.Windows.Forms.KeyEventHandler value_KeyDown = new System.Windows.Forms.KeyEventHandler(dgvGroups_KeyDown);
                if (_dgvGroups != null)
                {
                    _dgvGroups.LostFocus -= value_LostFocus;
                    _dgvGroups.GotFocus -= value_GotFocus;
                    _dgvGroups.CellPainting -= value_CellPainting;
                    _dgvGroups.CellEndEdit -= value_CellEndEdit;
                    _dgvGroups.MouseDown -= value_MouseDown;
                    _dgvGroups.KeyDown -= value_KeyDown;
                }

                _dgvGroups = value;
                if (_dgvGroups != null)
                {
                    _dgvGroups.LostFocus += value_LostFocus;
                    _dgvGroups.GotFocus += value_GotFocus;
                    _dgvGroups.CellPainting += value_CellPainting;
                    _dgvGroups.CellEndEdit += value_CellEndEdit;
                    _dgvGroups.MouseDown += value_MouseDown;
                    _dgvGroups.KeyDown += value_KeyDown;
                }
            }
        }
        internal virtual DataGridView Gruppe_Einzel
        {
            get
            {
                return _Gruppe_Einzel;
            }
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                System.Windows.Forms.DataGridViewCellMouseEventHandler value_CellMouseDoubleClick = new System.Windows.Forms.DataGridViewCellMouseEventHandler(Gruppe_Einzel_CellMouseDoubleClick);
                System.EventHandler value_LostFocus = new System.EventHandler(Gruppe_Einzel_GotFocus);
                System.EventHandler value_GotFocus = new System.EventHandler(Gruppe_Einzel_GotFocus);
                System.Windows.Forms.DataGridViewCellEventHandler value_CellClick = new System.Windows.Forms.DataGridViewCellEventHandler(Gruppe_Einzel_CellClick);
                System.Windows.Forms.DataGridViewCellCancelEventHandler value_CellBeginEdit = new System.Windows.Forms.DataGridViewCellCancelEventHandler(Gruppe_Einzel_CellBeginEdit);
                System.Windows.Forms.DragEventHandler value_DragDrop = new System.Windows.Forms.DragEventHandler(Gruppe_Einzel_DragDrop);
                System.EventHandler value_DragLeave = new System.EventHandler(Gruppe_Einzel_DragLeave);
                System.Windows.Forms.DragEventHandler value_DragEnter = new System.Windows.Forms.DragEventHandler(Gruppe_Einzel_DragEnter);
                System.Windows.Forms.MouseEventHandler value_MouseUp = new System.Windows.Forms.MouseEventHandler(Gruppe_Einzel_MouseUp);
                System.Windows.Forms.KeyEventHandler value_KeyDown = new System.Windows.Forms.KeyEventHandler(Gruppe_Einzel_KeyDown);
                System.Windows.Forms.DataGridViewEditingControlShowingEventHandler value_EditingControlShowing = new System.Windows.Forms.DataGridViewEditingControlShowingEventHandler(Gruppe_Einzel_EditingControlShowing);
                System.Windows.Forms.DataGridViewDataErrorEventHandler value_DataError = new System.Windows.Forms.DataGridViewDataErrorEventHandler(Gruppe_Einzel_DataError);
                System.Windows.Forms.DataGridViewCellPaintingEventHandler value_CellPainting = new System.Windows.Forms.DataGridViewCellPaintingEventHandler(Gruppe_Einzel_CellPainting);
                System.Windows.Forms.DataGridViewCellMouseEventHandler value_CellMouseDown = new System.Windows.Forms.DataGridViewCellMouseEventHandler(Gruppe_Einzel_CellMouseDown);
                if (_Gruppe_Einzel != null)
                {
                    _Gruppe_Einzel.CellMouseDoubleClick -= value_CellMouseDoubleClick;
                    _Gruppe_Einzel.LostFocus -= value_LostFocus;
                    _Gruppe_Einzel.GotFocus -= value_GotFocus;
                    _Gruppe_Einzel.CellClick -= value_CellClick;
                    _Gruppe_Einzel.CellBeginEdit -= value_CellBeginEdit;
                    _Gruppe_Einzel.DragDrop -= value_DragDrop;
                    _Gruppe_Einzel.DragLeave -= value_DragLeave;
                    _Gruppe_Einzel.DragEnter -= value_DragEnter;
                    _Gruppe_Einzel.MouseUp -= value_MouseUp;
                    _Gruppe_Einzel.KeyDown -= value_KeyDown;
                    _Gruppe_Einzel.EditingControlShowing -= value_EditingControlShowing;
                    _Gruppe_Einzel.DataError -= value_DataError;
                    _Gruppe_Einzel.CellPainting -= value_CellPainting;
                    _Gruppe_Einzel.CellMouseDown -= value_CellMouseDown;
                }

                _Gruppe_Einzel = value;
                if (_Gruppe_Einzel != null)
                {
                    _Gruppe_Einzel.CellMouseDoubleClick += value_CellMouseDoubleClick;
                    _Gruppe_Einzel.LostFocus += value_LostFocus;
                    _Gruppe_Einzel.GotFocus += value_GotFocus;
                    _Gruppe_Einzel.CellClick += value_CellClick;
                    _Gruppe_Einzel.CellBeginEdit += value_CellBeginEdit;
                    _Gruppe_Einzel.DragDrop += value_DragDrop;
                    _Gruppe_Einzel.DragLeave += value_DragLeave;
                    _Gruppe_Einzel.DragEnter += value_DragEnter;
                    _Gruppe_Einzel.MouseUp += value_MouseUp;
                    _Gruppe_Einzel.KeyDown += value_KeyDown;
                    _Gruppe_Einzel.EditingControlShowing += value_EditingControlShowing;
                    _Gruppe_Einzel.DataError += value_DataError;
                    _Gruppe_Einzel.CellPainting += value_CellPainting;
                    _Gruppe_Einzel.CellMouseDown += value_CellMouseDown;
                }
            }
        }
        internal virtual DataGridViewTextBoxColumn clmGrp
        {
            get
            {
                return _clmGrp;
            }
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                _clmGrp = value;
            }
        }
        internal virtual ContextMenuStrip conMenu
        {
            get
            {
                return _conMenu;
            }
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                _conMenu = value;
            }
        }
        internal virtual ToolStripMenuItem KopierenToolStripMenuItem
        {
            get
            {
                return _KopierenToolStripMenuItem;
            }
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                System.EventHandler value_Click = new System.EventHandler(KopierenToolStripMenuItem_Click);
                if (_KopierenToolStripMenuItem != null)
                {
                    _KopierenToolStripMenuItem.Click -= value_Click;
                }

                _KopierenToolStripMenuItem = value;
                if (_KopierenToolStripMenuItem != null)
                {
                    _KopierenToolStripMenuItem.Click += value_Click;
                }
            }
        }
        internal virtual ToolStripMenuItem CutToolStripMenuItem
        {
            get
            {
                return _CutToolStripMenuItem;
            }
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                System.EventHandler value_Click = new System.EventHandler(CutToolStripMenuItem_Click);
                if (_CutToolStripMenuItem != null)
                {
                    _CutToolStripMenuItem.Click -= value_Click;
                }

                _CutToolStripMenuItem = value;
                if (_CutToolStripMenuItem != null)
                {
                    _CutToolStripMenuItem.Click += value_Click;
                }
            }
        }
        internal virtual ToolStripMenuItem EinfügenToolStripMenuItem
        {
            get
            {
                return _EinfügenToolStripMenuItem;
            }
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                System.EventHandler value_Click = new System.EventHandler(EinfügenToolStripMenuItem_Click);
                if (_EinfügenToolStripMenuItem != null)
                {
                    _EinfügenToolStripMenuItem.Click -= value_Click;
                }

                _EinfügenToolStripMenuItem = value;
                if (_EinfügenToolStripMenuItem != null)
                {
                    _EinfügenToolStripMenuItem.Click += value_Click;
                }
            }
        }
        internal virtual ToolStripSeparator ToolStripSeparator1
        {
            get
            {
                return _ToolStripSeparator1;
            }
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                _ToolStripSeparator1 = value;
            }
        }
        internal virtual ToolStripMenuItem DeleteToolStripMenuItem
        {
            get
            {
                return _DeleteToolStripMenuItem;
            }
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                System.EventHandler value_Click = new System.EventHandler(DeleteToolStripMenuItem_Click);
                if (_DeleteToolStripMenuItem != null)
                {
                    _DeleteToolStripMenuItem.Click -= value_Click;
                }

                _DeleteToolStripMenuItem = value;
                if (_DeleteToolStripMenuItem != null)
                {
                    _DeleteToolStripMenuItem.Click += value_Click;
                }
            }
        }
        internal virtual ToolStripMenuItem VDFBereichÄndernToolStripMenuItem
        {
            get
            {
                return _VDFBereichÄndernToolStripMenuItem;
            }
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                _VDFBereichÄndernToolStripMenuItem = value;
            }
        }
        internal virtual ToolStripSeparator ToolStripSeparator2
        {
            get
            {
                return _ToolStripSeparator2;
            }
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                _ToolStripSeparator2 = value;
            }
        }
        internal virtual DataGridViewTextBoxColumn clmNameList_GlobalName
        {
            get
            {
                return _clmNameList_GlobalName;
            }
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                _clmNameList_GlobalName = value;
            }
        }
        internal virtual DataGridViewTextBoxColumn clmNameList_Gr
        {
            get
            {
                return _clmNameList_Gr;
            }
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                _clmNameList_Gr = value;
            }
        }
        internal virtual DataGridViewTextBoxColumn clmNameList_PV
        {
            get
            {
                return _clmNameList_PV;
            }
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                _clmNameList_PV = value;
            }
        }
        internal virtual DataGridViewTextBoxColumn clmNameList_Offset
        {
            get
            {
                return _clmNameList_Offset;
            }
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                _clmNameList_Offset = value;
            }
        }
        internal virtual DataGridViewTextBoxColumn clmNameList_BitAnzahl
        {
            get
            {
                return _clmNameList_BitAnzahl;
            }
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                _clmNameList_BitAnzahl = value;
            }
        }
        internal virtual DataGridViewTextBoxColumn clmNameList_Rem
        {
            get
            {
                return _clmNameList_Rem;
            }
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                _clmNameList_Rem = value;
            }
        }
        internal virtual DataGridViewTextBoxColumn DataGridViewTextBoxColumn1
        {
            get
            {
                return _DataGridViewTextBoxColumn1;
            }
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                _DataGridViewTextBoxColumn1 = value;
            }
        }
        internal virtual DataGridViewTextBoxColumn DataGridViewTextBoxColumn2
        {
            get
            {
                return _DataGridViewTextBoxColumn2;
            }
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                _DataGridViewTextBoxColumn2 = value;
            }
        }
        internal virtual DataGridViewTextBoxColumn DataGridViewTextBoxColumn3
        {
            get
            {
                return _DataGridViewTextBoxColumn3;
            }
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                _DataGridViewTextBoxColumn3 = value;
            }
        }
        internal virtual DataGridViewTextBoxColumn DataGridViewTextBoxColumn4
        {
            get
            {
                return _DataGridViewTextBoxColumn4;
            }
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                _DataGridViewTextBoxColumn4 = value;
            }
        }
        internal virtual DataGridViewTextBoxColumn DataGridViewTextBoxColumn5
        {
            get
            {
                return _DataGridViewTextBoxColumn5;
            }
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                _DataGridViewTextBoxColumn5 = value;
            }
        }
        internal virtual DataGridViewTextBoxColumn DataGridViewTextBoxColumn6
        {
            get
            {
                return _DataGridViewTextBoxColumn6;
            }
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                _DataGridViewTextBoxColumn6 = value;
            }
        }
        internal virtual DataGridViewTextBoxColumn DataGridViewTextBoxColumn7
        {
            get
            {
                return _DataGridViewTextBoxColumn7;
            }
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                _DataGridViewTextBoxColumn7 = value;
            }
        }
        internal virtual DataGridViewTextBoxColumn DataGridViewTextBoxColumn8
        {
            get
            {
                return _DataGridViewTextBoxColumn8;
            }
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                _DataGridViewTextBoxColumn8 = value;
            }
        }
        internal virtual DataGridViewTextBoxColumn DataGridViewTextBoxColumn9
        {
            get
            {
                return _DataGridViewTextBoxColumn9;
            }
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                _DataGridViewTextBoxColumn9 = value;
            }
        }
        internal virtual DataGridViewTextBoxColumn DataGridViewTextBoxColumn10
        {
            get
            {
                return _DataGridViewTextBoxColumn10;
            }
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                _DataGridViewTextBoxColumn10 = value;
            }
        }
        internal virtual DataGridViewTextBoxColumn DataGridViewTextBoxColumn11
        {
            get
            {
                return _DataGridViewTextBoxColumn11;
            }
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                _DataGridViewTextBoxColumn11 = value;
            }
        }
        internal virtual DataGridViewTextBoxColumn DataGridViewTextBoxColumn12
        {
            get
            {
                return _DataGridViewTextBoxColumn12;
            }
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                _DataGridViewTextBoxColumn12 = value;
            }
        }
        internal virtual DataGridViewTextBoxColumn DataGridViewTextBoxColumn13
        {
            get
            {
                return _DataGridViewTextBoxColumn13;
            }
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                _DataGridViewTextBoxColumn13 = value;
            }
        }
        internal virtual DataGridViewTextBoxColumn DataGridViewTextBoxColumn14
        {
            get
            {
                return _DataGridViewTextBoxColumn14;
            }
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                _DataGridViewTextBoxColumn14 = value;
            }
        }
        internal virtual System.Windows.Forms.Button btnCancel
        {
            get
            {
                return _btnCancel;
            }
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                System.EventHandler value_Click = new System.EventHandler(btnCancel_Click);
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
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                System.EventHandler value_Click = new System.EventHandler(btnOK_Click);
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
        internal virtual ToolStripMenuItem DatabaseToolStripMenuItem
        {
            get
            {
                return _DatabaseToolStripMenuItem;
            }
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                System.EventHandler value_Click = new System.EventHandler(DatabaseToolStripMenuItem_Click);
                if (_DatabaseToolStripMenuItem != null)
                {
                    _DatabaseToolStripMenuItem.Click -= value_Click;
                }

                _DatabaseToolStripMenuItem = value;
                if (_DatabaseToolStripMenuItem != null)
                {
                    _DatabaseToolStripMenuItem.Click += value_Click;
                }
            }
        }
        internal virtual ToolStripSeparator ToolStripSeparator3
        {
            get
            {
                return _ToolStripSeparator3;
            }
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                _ToolStripSeparator3 = value;
            }
        }
        internal virtual ToolStripMenuItem ImportierenToolStripMenuItem
        {
            get
            {
                return _ImportierenToolStripMenuItem;
            }
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                System.EventHandler value_DropDownOpening = new System.EventHandler(ImportierenToolStripMenuItem_DropDownOpening);
                if (_ImportierenToolStripMenuItem != null)
                {
                    _ImportierenToolStripMenuItem.DropDownOpening -= value_DropDownOpening;
                }

                _ImportierenToolStripMenuItem = value;
                if (_ImportierenToolStripMenuItem != null)
                {
                    _ImportierenToolStripMenuItem.DropDownOpening += value_DropDownOpening;
                }
            }
        }
        internal virtual ToolStripMenuItem FrmVDFGruppeSiemensStep7ToolStripMenuItem
        {
            get
            {
                return _FrmVDFGruppeSiemensStep7ToolStripMenuItem;
            }
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                System.EventHandler value_Click = new System.EventHandler(SiemensStep7ToolStripMenuItem1_Click);
                if (_FrmVDFGruppeSiemensStep7ToolStripMenuItem != null)
                {
                    _FrmVDFGruppeSiemensStep7ToolStripMenuItem.Click -= value_Click;
                }

                _FrmVDFGruppeSiemensStep7ToolStripMenuItem = value;
                if (_FrmVDFGruppeSiemensStep7ToolStripMenuItem != null)
                {
                    _FrmVDFGruppeSiemensStep7ToolStripMenuItem.Click += value_Click;
                }
            }
        }
        internal virtual ToolStripMenuItem FrmVDFGruppeOPCBrowserToolStripMenuItem
        {
            get
            {
                return _FrmVDFGruppeOPCBrowserToolStripMenuItem;
            }
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                System.EventHandler value_Click = new System.EventHandler(OPCBrowserToolStripMenuItem1_Click);
                if (_FrmVDFGruppeOPCBrowserToolStripMenuItem != null)
                {
                    _FrmVDFGruppeOPCBrowserToolStripMenuItem.Click -= value_Click;
                }

                _FrmVDFGruppeOPCBrowserToolStripMenuItem = value;
                if (_FrmVDFGruppeOPCBrowserToolStripMenuItem != null)
                {
                    _FrmVDFGruppeOPCBrowserToolStripMenuItem.Click += value_Click;
                }
            }
        }
        internal virtual ToolStripMenuItem FrmVDFGruppeCodeSysToolStripMenuItem
        {
            get
            {
                return _FrmVDFGruppeCodeSysToolStripMenuItem;
            }
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                System.EventHandler value_Click = new System.EventHandler(CodeSysToolStripMenuItem1_Click);
                if (_FrmVDFGruppeCodeSysToolStripMenuItem != null)
                {
                    _FrmVDFGruppeCodeSysToolStripMenuItem.Click -= value_Click;
                }

                _FrmVDFGruppeCodeSysToolStripMenuItem = value;
                if (_FrmVDFGruppeCodeSysToolStripMenuItem != null)
                {
                    _FrmVDFGruppeCodeSysToolStripMenuItem.Click += value_Click;
                }
            }
        }
    }
}
