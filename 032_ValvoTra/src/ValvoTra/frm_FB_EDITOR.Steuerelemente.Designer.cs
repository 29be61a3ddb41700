namespace ValvoTra
{
    public partial class frm_FB_EDITOR : System.Windows.Forms.Form
    {
        internal virtual System.Windows.Forms.SplitContainer SplitContainer1
        {
            get
            {
                return _SplitContainer1;
            }

            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                void _MouseUp()
                {
                    _SplitContainer1.Panel2.MouseUp -= SplitContainer1_Panel2_MouseUp;
                }

                void _HelpRequested()
                {
                    _SplitContainer1.HelpRequested -= SplitContainer1_HelpRequested;
                }

                void _Paint()
                {
                    _SplitContainer1.Panel2.Paint -= SplitContainer1_Panel2_Paint;
                }

                if (_SplitContainer1 is object)
                {
                    _MouseUp();
                    _HelpRequested();
                    _Paint();
                }

                _SplitContainer1 = value;
                if (_SplitContainer1 is object)
                {
                    _SplitContainer1.Panel2.MouseUp += SplitContainer1_Panel2_MouseUp;
                    _SplitContainer1.HelpRequested += SplitContainer1_HelpRequested;
                    _SplitContainer1.Panel2.Paint += SplitContainer1_Panel2_Paint;
                }
            }
        }

        internal virtual System.Windows.Forms.ContextMenuStrip ContextMenuStrip1
        {
            get
            {
                return _ContextMenuStrip1;
            }

            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                _ContextMenuStrip1 = value;
            }
        }

        internal virtual System.Windows.Forms.MenuStrip MenuStrip1
        {
            get
            {
                return _MenuStrip1;
            }

            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                _MenuStrip1 = value;
            }
        }

        internal virtual System.Windows.Forms.ToolStripMenuItem FBToolStripMenuItem
        {
            get
            {
                return _FBToolStripMenuItem;
            }

            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                _FBToolStripMenuItem = value;
            }
        }

        internal virtual System.Windows.Forms.ToolStrip ToolStrip1
        {
            get
            {
                return _ToolStrip1;
            }

            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                _ToolStrip1 = value;
            }
        }

        internal virtual System.Windows.Forms.ToolStripButton NeuToolStripButton
        {
            get
            {
                return _NeuToolStripButton;
            }

            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                void _Click()
                {
                    _NeuToolStripButton.Click -= NeuToolStripButton_Click;
                }

                if (_NeuToolStripButton is object)
                {
                    _Click();
                }

                _NeuToolStripButton = value;
                if (_NeuToolStripButton is object)
                {
                    _NeuToolStripButton.Click += NeuToolStripButton_Click;
                }
            }
        }

        internal virtual System.Windows.Forms.ToolStripButton DruckenToolStripButton
        {
            get
            {
                return _DruckenToolStripButton;
            }

            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                _DruckenToolStripButton = value;
            }
        }

        internal virtual System.Windows.Forms.ToolStripSeparator toolStripSeparator
        {
            get
            {
                return _toolStripSeparator;
            }

            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                _toolStripSeparator = value;
            }
        }

        internal virtual System.Windows.Forms.ToolStripButton AusschneidenToolStripButton
        {
            get
            {
                return _AusschneidenToolStripButton;
            }

            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                void _Click()
                {
                    _AusschneidenToolStripButton.Click -= AusschneidenToolStripButton_Click;
                }

                if (_AusschneidenToolStripButton is object)
                {
                    _Click();
                }

                _AusschneidenToolStripButton = value;
                if (_AusschneidenToolStripButton is object)
                {
                    _AusschneidenToolStripButton.Click += AusschneidenToolStripButton_Click;
                }
            }
        }

        internal virtual System.Windows.Forms.ToolStripButton KopierenToolStripButton
        {
            get
            {
                return _KopierenToolStripButton;
            }

            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                void _Click()
                {
                    _KopierenToolStripButton.Click -= KopierenToolStripButton_Click;
                }

                if (_KopierenToolStripButton is object)
                {
                    _Click();
                }

                _KopierenToolStripButton = value;
                if (_KopierenToolStripButton is object)
                {
                    _KopierenToolStripButton.Click += KopierenToolStripButton_Click;
                }
            }
        }

        internal virtual System.Windows.Forms.ToolStripButton EinfügenToolStripButton
        {
            get
            {
                return _EinfügenToolStripButton;
            }

            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                void _Click()
                {
                    _EinfügenToolStripButton.Click -= EinfügenToolStripButton_Click;
                }

                if (_EinfügenToolStripButton is object)
                {
                    _Click();
                }

                _EinfügenToolStripButton = value;
                if (_EinfügenToolStripButton is object)
                {
                    _EinfügenToolStripButton.Click += EinfügenToolStripButton_Click;
                }
            }
        }

        internal virtual System.Windows.Forms.ToolStripButton HilfeToolStripButton
        {
            get
            {
                return _HilfeToolStripButton;
            }

            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                void _Click()
                {
                    _HilfeToolStripButton.Click -= HilfeToolStripButton_Click;
                }

                if (_HilfeToolStripButton is object)
                {
                    _Click();
                }

                _HilfeToolStripButton = value;
                if (_HilfeToolStripButton is object)
                {
                    _HilfeToolStripButton.Click += HilfeToolStripButton_Click;
                }
            }
        }

        internal virtual System.Windows.Forms.ToolStripSeparator ToolStripSeparator7
        {
            get
            {
                return _ToolStripSeparator7;
            }

            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                _ToolStripSeparator7 = value;
            }
        }

        internal virtual System.Windows.Forms.ToolStripSeparator ToolStripSeparator12
        {
            get
            {
                return _ToolStripSeparator12;
            }

            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                _ToolStripSeparator12 = value;
            }
        }

        internal virtual System.Windows.Forms.ToolStripTextBox FB_PrivateDescription
        {
            get
            {
                return _FB_PrivateDescription;
            }

            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                void _LostFocus()
                {
                    _FB_PrivateDescription.LostFocus -= FB_PrivateDescription_LostFocus;
                }

                void _KeyPress()
                {
                    _FB_PrivateDescription.KeyPress -= FB_PrivateDescription_KeyPress;
                }

                void _GotFocus()
                {
                    _FB_PrivateDescription.GotFocus -= FB_PrivateDescription_GotFocus;
                }

                if (_FB_PrivateDescription is object)
                {
                    _LostFocus();
                    _KeyPress();
                    _GotFocus();
                }

                _FB_PrivateDescription = value;
                if (_FB_PrivateDescription is object)
                {
                    _FB_PrivateDescription.LostFocus += FB_PrivateDescription_LostFocus;
                    _FB_PrivateDescription.KeyPress += FB_PrivateDescription_KeyPress;
                    _FB_PrivateDescription.GotFocus += FB_PrivateDescription_GotFocus;
                }
            }
        }

        internal virtual System.Windows.Forms.ToolStripComboBox BedingungToolStripCombo
        {
            get
            {
                return _BedingungToolStripCombo;
            }

            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                void _SelectedIndexChanged()
                {
                    _BedingungToolStripCombo.SelectedIndexChanged -= BedingungToolStripCombo_SelectedIndexChanged;
                }

                if (_BedingungToolStripCombo is object)
                {
                    _SelectedIndexChanged();
                }

                _BedingungToolStripCombo = value;
                if (_BedingungToolStripCombo is object)
                {
                    _BedingungToolStripCombo.SelectedIndexChanged += BedingungToolStripCombo_SelectedIndexChanged;
                }
            }
        }

        internal virtual System.Windows.Forms.ToolStripTextBox ToolStripTextBox_VDF
        {
            get
            {
                return _ToolStripTextBox_VDF;
            }

            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                void _LostFocus()
                {
                    _ToolStripTextBox_VDF.LostFocus -= ToolStripTextBox_VDF_LostFocus;
                }

                void _KeyPress()
                {
                    _ToolStripTextBox_VDF.KeyPress -= ToolStripTextBox_VDF_KeyPress;
                }

                if (_ToolStripTextBox_VDF is object)
                {
                    _LostFocus();
                    _KeyPress();
                }

                _ToolStripTextBox_VDF = value;
                if (_ToolStripTextBox_VDF is object)
                {
                    _ToolStripTextBox_VDF.LostFocus += ToolStripTextBox_VDF_LostFocus;
                    _ToolStripTextBox_VDF.KeyPress += ToolStripTextBox_VDF_KeyPress;
                }
            }
        }

        internal virtual System.Windows.Forms.ToolStripButton ToolStripButton_VDF
        {
            get
            {
                return _ToolStripButton_VDF;
            }

            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                void _Click()
                {
                    _ToolStripButton_VDF.Click -= ToolStripButton_VDF_Click;
                }

                if (_ToolStripButton_VDF is object)
                {
                    _Click();
                }

                _ToolStripButton_VDF = value;
                if (_ToolStripButton_VDF is object)
                {
                    _ToolStripButton_VDF.Click += ToolStripButton_VDF_Click;
                }
            }
        }

        internal virtual System.Windows.Forms.ToolStripLabel ToolStripLabel_FBNR
        {
            get
            {
                return _ToolStripLabel_FBNR;
            }

            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                _ToolStripLabel_FBNR = value;
            }
        }

        internal virtual System.Windows.Forms.ToolStripMenuItem ZuordnenToolStripMenuItem
        {
            get
            {
                return _ZuordnenToolStripMenuItem;
            }

            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                void _Click()
                {
                    _ZuordnenToolStripMenuItem.Click -= ZuordnenToolStripMenuItem_Click;
                }

                if (_ZuordnenToolStripMenuItem is object)
                {
                    _Click();
                }

                _ZuordnenToolStripMenuItem = value;
                if (_ZuordnenToolStripMenuItem is object)
                {
                    _ZuordnenToolStripMenuItem.Click += ZuordnenToolStripMenuItem_Click;
                }
            }
        }

        internal virtual System.Windows.Forms.ToolStripMenuItem ZuordnungAufhebenToolStripMenuItem
        {
            get
            {
                return _ZuordnungAufhebenToolStripMenuItem;
            }

            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                void _Click()
                {
                    _ZuordnungAufhebenToolStripMenuItem.Click -= ZuordnungAufhebenToolStripMenuItem_Click;
                }

                if (_ZuordnungAufhebenToolStripMenuItem is object)
                {
                    _Click();
                }

                _ZuordnungAufhebenToolStripMenuItem = value;
                if (_ZuordnungAufhebenToolStripMenuItem is object)
                {
                    _ZuordnungAufhebenToolStripMenuItem.Click += ZuordnungAufhebenToolStripMenuItem_Click;
                }
            }
        }

        internal virtual System.Windows.Forms.ToolStripMenuItem FBManagerPrintToolStripMenuItem
        {
            get
            {
                return _FBManagerPrintToolStripMenuItem;
            }

            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                void _Click()
                {
                    _FBManagerPrintToolStripMenuItem.Click -= FBManagerPrintToolStripMenuItem_Click;
                }

                if (_FBManagerPrintToolStripMenuItem is object)
                {
                    _Click();
                }

                _FBManagerPrintToolStripMenuItem = value;
                if (_FBManagerPrintToolStripMenuItem is object)
                {
                    _FBManagerPrintToolStripMenuItem.Click += FBManagerPrintToolStripMenuItem_Click;
                }
            }
        }

        internal virtual System.Windows.Forms.ToolStripMenuItem FBHELPToolStripMenuItem
        {
            get
            {
                return _FBHELPToolStripMenuItem;
            }

            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                _FBHELPToolStripMenuItem = value;
            }
        }

        internal virtual System.Windows.Forms.ToolStripMenuItem FBHelpMainToolStripMenuItem
        {
            get
            {
                return _FBHelpMainToolStripMenuItem;
            }

            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                void _Click()
                {
                    _FBHelpMainToolStripMenuItem.Click -= FBHelpMainToolStripMenuItem_Click;
                }

                if (_FBHelpMainToolStripMenuItem is object)
                {
                    _Click();
                }

                _FBHelpMainToolStripMenuItem = value;
                if (_FBHelpMainToolStripMenuItem is object)
                {
                    _FBHelpMainToolStripMenuItem.Click += FBHelpMainToolStripMenuItem_Click;
                }
            }
        }

        internal virtual System.Windows.Forms.ToolStripMenuItem FBClosewindowToolStripMenuItem
        {
            get
            {
                return _FBClosewindowToolStripMenuItem;
            }

            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                void _Click()
                {
                    _FBClosewindowToolStripMenuItem.Click -= FBClosewindowToolStripMenuItem_Click;
                }

                if (_FBClosewindowToolStripMenuItem is object)
                {
                    _Click();
                }

                _FBClosewindowToolStripMenuItem = value;
                if (_FBClosewindowToolStripMenuItem is object)
                {
                    _FBClosewindowToolStripMenuItem.Click += FBClosewindowToolStripMenuItem_Click;
                }
            }
        }

        internal virtual System.Windows.Forms.ToolStripMenuItem FBHelpFBDetailToolStripMenuItem
        {
            get
            {
                return _FBHelpFBDetailToolStripMenuItem;
            }

            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                void _Click()
                {
                    _FBHelpFBDetailToolStripMenuItem.Click -= FBHelpFBDetailToolStripMenuItem_Click;
                }

                if (_FBHelpFBDetailToolStripMenuItem is object)
                {
                    _Click();
                }

                _FBHelpFBDetailToolStripMenuItem = value;
                if (_FBHelpFBDetailToolStripMenuItem is object)
                {
                    _FBHelpFBDetailToolStripMenuItem.Click += FBHelpFBDetailToolStripMenuItem_Click;
                }
            }
        }

        internal virtual System.Windows.Forms.DataGridView dgv_FB_List
        {
            get
            {
                return _dgv_FB_List;
            }

            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                void _DragLeave()
                {
                    _dgv_FB_List.DragLeave -= dgv_FB_List_DragLeave;
                }

                void _DragEnter()
                {
                    _dgv_FB_List.DragEnter -= dgv_FB_List_DragEnter;
                }

                void _DragDrop()
                {
                    _dgv_FB_List.DragDrop -= dgv_FB_List_DragDrop;
                }

                void _MouseUp()
                {
                    _dgv_FB_List.MouseUp -= dgv_FB_List_MouseUp;
                }

                void _KeyUp()
                {
                    _dgv_FB_List.KeyUp -= dgv_FB_List_KeyUp;
                }

                void _MouseDown()
                {
                    _dgv_FB_List.MouseDown -= dgv_FB_List_MouseDown;
                }

                void _DragOver()
                {
                    _dgv_FB_List.DragOver -= dgv_FB_List_DragOver;
                }

                if (_dgv_FB_List is object)
                {
                    _DragLeave();
                    _DragEnter();
                    _DragDrop();
                    _MouseUp();
                    _KeyUp();
                    _MouseDown();
                    _DragOver();
                }

                _dgv_FB_List = value;
                if (_dgv_FB_List is object)
                {
                    _dgv_FB_List.DragLeave += dgv_FB_List_DragLeave;
                    _dgv_FB_List.DragEnter += dgv_FB_List_DragEnter;
                    _dgv_FB_List.DragDrop += dgv_FB_List_DragDrop;
                    _dgv_FB_List.MouseUp += dgv_FB_List_MouseUp;
                    _dgv_FB_List.KeyUp += dgv_FB_List_KeyUp;
                    _dgv_FB_List.MouseDown += dgv_FB_List_MouseDown;
                    _dgv_FB_List.DragOver += dgv_FB_List_DragOver;
                }
            }
        }

        internal virtual System.Windows.Forms.ToolStripLabel ToolStripLabel_Bezeichnung
        {
            get
            {
                return _ToolStripLabel_Bezeichnung;
            }

            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                _ToolStripLabel_Bezeichnung = value;
            }
        }

        internal virtual System.Windows.Forms.ToolStripMenuItem FBManagerCopyToolStripMenuItem1
        {
            get
            {
                return _FBManagerCopyToolStripMenuItem1;
            }

            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                void _Click()
                {
                    _FBManagerCopyToolStripMenuItem1.Click -= FBManagerCopyToolStripMenuItem1_Click;
                }

                if (_FBManagerCopyToolStripMenuItem1 is object)
                {
                    _Click();
                }

                _FBManagerCopyToolStripMenuItem1 = value;
                if (_FBManagerCopyToolStripMenuItem1 is object)
                {
                    _FBManagerCopyToolStripMenuItem1.Click += FBManagerCopyToolStripMenuItem1_Click;
                }
            }
        }

        internal virtual System.Windows.Forms.ToolStripSeparator ToolStripSeparator1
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

        internal virtual System.Windows.Forms.ToolStripMenuItem FBManagerPasteToolStripMenuItem1
        {
            get
            {
                return _FBManagerPasteToolStripMenuItem1;
            }

            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                void _Click()
                {
                    _FBManagerPasteToolStripMenuItem1.Click -= FBManagerPasteToolStripMenuItem1_Click;
                }

                if (_FBManagerPasteToolStripMenuItem1 is object)
                {
                    _Click();
                }

                _FBManagerPasteToolStripMenuItem1 = value;
                if (_FBManagerPasteToolStripMenuItem1 is object)
                {
                    _FBManagerPasteToolStripMenuItem1.Click += FBManagerPasteToolStripMenuItem1_Click;
                }
            }
        }

        internal virtual System.Windows.Forms.ToolStripSeparator ToolStripSeparator2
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

        internal virtual System.Windows.Forms.ToolStripMenuItem FBNummerierenToolStripMenuItem1
        {
            get
            {
                return _FBNummerierenToolStripMenuItem1;
            }

            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                void _Click()
                {
                    _FBNummerierenToolStripMenuItem1.Click -= FBNummerierenToolStripMenuItem1_Click;
                }

                if (_FBNummerierenToolStripMenuItem1 is object)
                {
                    _Click();
                }

                _FBNummerierenToolStripMenuItem1 = value;
                if (_FBNummerierenToolStripMenuItem1 is object)
                {
                    _FBNummerierenToolStripMenuItem1.Click += FBNummerierenToolStripMenuItem1_Click;
                }
            }
        }

        internal virtual System.Windows.Forms.ToolStripSeparator ToolStripSeparator4
        {
            get
            {
                return _ToolStripSeparator4;
            }

            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                _ToolStripSeparator4 = value;
            }
        }

        internal virtual System.Windows.Forms.ToolStripMenuItem FBManagerCopyToolStripMenuItem
        {
            get
            {
                return _FBManagerCopyToolStripMenuItem;
            }

            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                void _Click()
                {
                    _FBManagerCopyToolStripMenuItem.Click -= FBManagerCopyToolStripMenuItem_Click;
                }

                if (_FBManagerCopyToolStripMenuItem is object)
                {
                    _Click();
                }

                _FBManagerCopyToolStripMenuItem = value;
                if (_FBManagerCopyToolStripMenuItem is object)
                {
                    _FBManagerCopyToolStripMenuItem.Click += FBManagerCopyToolStripMenuItem_Click;
                }
            }
        }

        internal virtual System.Windows.Forms.ToolStripMenuItem FBManagerDeleteToolStripMenuItem
        {
            get
            {
                return _FBManagerDeleteToolStripMenuItem;
            }

            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                void _Click()
                {
                    _FBManagerDeleteToolStripMenuItem.Click -= FBManagerDeleteToolStripMenuItem_Click;
                }

                if (_FBManagerDeleteToolStripMenuItem is object)
                {
                    _Click();
                }

                _FBManagerDeleteToolStripMenuItem = value;
                if (_FBManagerDeleteToolStripMenuItem is object)
                {
                    _FBManagerDeleteToolStripMenuItem.Click += FBManagerDeleteToolStripMenuItem_Click;
                }
            }
        }

        internal virtual System.Windows.Forms.ToolStripMenuItem FBManagerPasteToolStripMenuItem
        {
            get
            {
                return _FBManagerPasteToolStripMenuItem;
            }

            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                void _Click()
                {
                    _FBManagerPasteToolStripMenuItem.Click -= FBManagerPasteToolStripMenuItem_Click;
                }

                if (_FBManagerPasteToolStripMenuItem is object)
                {
                    _Click();
                }

                _FBManagerPasteToolStripMenuItem = value;
                if (_FBManagerPasteToolStripMenuItem is object)
                {
                    _FBManagerPasteToolStripMenuItem.Click += FBManagerPasteToolStripMenuItem_Click;
                }
            }
        }

        internal virtual System.Windows.Forms.ToolStripMenuItem FBManagerNEUAnlegenToolStripMenuItem
        {
            get
            {
                return _FBManagerNEUAnlegenToolStripMenuItem;
            }

            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                void _Click()
                {
                    _FBManagerNEUAnlegenToolStripMenuItem.Click -= FBManagerNEUAnlegenToolStripMenuItem_Click;
                }

                if (_FBManagerNEUAnlegenToolStripMenuItem is object)
                {
                    _Click();
                }

                _FBManagerNEUAnlegenToolStripMenuItem = value;
                if (_FBManagerNEUAnlegenToolStripMenuItem is object)
                {
                    _FBManagerNEUAnlegenToolStripMenuItem.Click += FBManagerNEUAnlegenToolStripMenuItem_Click;
                }
            }
        }

        internal virtual System.Windows.Forms.ToolStripSeparator ToolStripSeparator5
        {
            get
            {
                return _ToolStripSeparator5;
            }

            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                _ToolStripSeparator5 = value;
            }
        }

        internal virtual System.Windows.Forms.ToolStripLabel ToolStrip_VDF_gleich_eins
        {
            get
            {
                return _ToolStrip_VDF_gleich_eins;
            }

            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                _ToolStrip_VDF_gleich_eins = value;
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
                void _Click()
                {
                    _btnCancel.Click -= btnCancel_Click;
                }

                if (_btnCancel is object)
                {
                    _Click();
                }

                _btnCancel = value;
                if (_btnCancel is object)
                {
                    _btnCancel.Click += btnCancel_Click;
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
                void _Click()
                {
                    _btnOK.Click -= btnOK_Click;
                }

                if (_btnOK is object)
                {
                    _Click();
                }

                _btnOK = value;
                if (_btnOK is object)
                {
                    _btnOK.Click += btnOK_Click;
                }
            }
        }

        internal virtual System.Windows.Forms.Label Label1
        {
            get
            {
                return _Label1;
            }

            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                _Label1 = value;
            }
        }

        internal virtual System.Windows.Forms.DataGridViewTextBoxColumn DataGridViewTextBoxColumn1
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

        internal virtual System.Windows.Forms.DataGridViewTextBoxColumn DataGridViewTextBoxColumn2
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

        internal virtual System.Windows.Forms.DataGridViewTextBoxColumn DataGridViewTextBoxColumn3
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

        internal virtual System.Windows.Forms.DataGridViewTextBoxColumn DataGridViewTextBoxColumn4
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

        internal virtual System.Windows.Forms.DataGridViewTextBoxColumn DataGridViewTextBoxColumn5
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

        internal virtual System.Windows.Forms.ToolStripSeparator ToolStripSeparator3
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

        internal virtual System.Windows.Forms.ToolStripButton ToolStripButton1
        {
            get
            {
                return _ToolStripButton1;
            }

            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                void _Click()
                {
                    _ToolStripButton1.Click -= ToolStripButton1_Click;
                }

                if (_ToolStripButton1 is object)
                {
                    _Click();
                }

                _ToolStripButton1 = value;
                if (_ToolStripButton1 is object)
                {
                    _ToolStripButton1.Click += ToolStripButton1_Click;
                }
            }
        }

        internal virtual System.Windows.Forms.DataGridViewTextBoxColumn DataGridViewTextBoxColumn6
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

        internal virtual System.Windows.Forms.PictureBox PictureBox1
        {
            get
            {
                return _PictureBox1;
            }

            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                void _Click()
                {
                    _PictureBox1.Click -= PictureBox1_Click;
                }

                if (_PictureBox1 is object)
                {
                    _Click();
                }

                _PictureBox1 = value;
                if (_PictureBox1 is object)
                {
                    _PictureBox1.Click += PictureBox1_Click;
                }
            }
        }

        internal virtual System.Windows.Forms.TextBox TextBox1
        {
            get
            {
                return _TextBox1;
            }

            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                void _KeyPress()
                {
                    _TextBox1.KeyPress -= TextBox1_KeyPress;
                }

                if (_TextBox1 is object)
                {
                    _KeyPress();
                }

                _TextBox1 = value;
                if (_TextBox1 is object)
                {
                    _TextBox1.KeyPress += TextBox1_KeyPress;
                }
            }
        }

        internal virtual System.Windows.Forms.DataGridViewTextBoxColumn FB_Nr1
        {
            get
            {
                return _FB_Nr1;
            }

            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                _FB_Nr1 = value;
            }
        }

        internal virtual System.Windows.Forms.DataGridViewTextBoxColumn FB_Description1
        {
            get
            {
                return _FB_Description1;
            }

            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                _FB_Description1 = value;
            }
        }
    }
}
