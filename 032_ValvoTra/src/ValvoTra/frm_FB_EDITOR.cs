/*
 * Holds the function-block editor form's control fields, the properties that wrap them, a static
 * accessor that returns a single live form, a factory for the controls that make up a block
 * drawing, and a key filter for numeric input. A property whose setter names a handler detaches
 * that handler from the old control and attaches it to the new one, so assigning the control is
 * what connects its Click or Tick event. The other properties only store the reference.
 * CreateFBControl builds the requested kind of control and hooks text fields and buttons to the
 * form's focus, key and click handlers. It then applies the text, tag, position and size that
 * every kind shares, and returns the control without adding it to any container.
 */
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using System;
using System.Drawing;
using System.IO.Ports;
using System.Runtime.CompilerServices;
using System.Windows.Forms;

namespace ValvoTra
{
    public partial class frm_FB_EDITOR : Form
    {
        private System.ComponentModel.IContainer components;
        /// <summary>
        /// Backs getInstance. It keeps the form that getInstance returns until that form is
        /// disposed, and the next call then replaces it.
        /// </summary>
        private static frm_FB_EDITOR CurrentInstance;
        /// <summary>
        /// Has no initializer, so it starts at 0, unlike nRowIndex below.
        /// </summary>
        private int NewRowIndex;
        /// <summary>
        /// Starts at -1, a value no DataGridView row index can take.
        /// </summary>
        private int nRowIndex = -1;
        private bool DoNoActualizeTreeview;
        private PV_Struct tFB_PVadr;
        /// <summary>
        /// Public, and starts at -1 like nRowIndex, before any other code runs.
        /// </summary>
        public int Temp_FBNR = -1;
        private bool od;
        /// <summary>
        /// Boolean fields without an initializer, such as this one and FB_ChangedFlag, start as
        /// false.
        /// </summary>
        private bool WurdeGeändertFlag;
        private object LastControl;
        private int DragDropDran;
        private structFB FB_ClipBoard;
        private bool FB_ChangedFlag;
        /// <summary>
        /// Holds the text "ALL" from construction, before the constructor body or any event runs.
        /// </summary>
        private string LastKategorie = "ALL";
        // Der Funktionsbaustein, der gerade bearbeitet wird.
        private structFB glbFB;
        /// <summary>
        /// Backing fields for the form's controls. Several of them are reached through the
        /// properties below, whose setters attach event handlers, so assigning one of these fields
        /// directly stores the control without that wiring.
        /// </summary>
        private System.Windows.Forms.ToolStripButton _AusschneidenToolStripButton;
        private System.Windows.Forms.ToolStripComboBox _BedingungToolStripCombo;
        private ToolStripMenuItem _CommunicationPVMoveToolStripMenuItem_IN;
        private ToolStripMenuItem _CommunicationPVMoveToolStripMenuItem_IN_OUT;
        private ToolStripMenuItem _CommunicationPVMoveToolStripMenuItem_OUT;
        private System.Windows.Forms.ContextMenuStrip _ContextMenuStrip1;
        private System.Windows.Forms.DataGridViewTextBoxColumn _DataGridViewTextBoxColumn1;
        private System.Windows.Forms.DataGridViewTextBoxColumn _DataGridViewTextBoxColumn2;
        private System.Windows.Forms.DataGridViewTextBoxColumn _DataGridViewTextBoxColumn3;
        private System.Windows.Forms.DataGridViewTextBoxColumn _DataGridViewTextBoxColumn4;
        private System.Windows.Forms.DataGridViewTextBoxColumn _DataGridViewTextBoxColumn5;
        private System.Windows.Forms.DataGridViewTextBoxColumn _DataGridViewTextBoxColumn6;
        private System.Windows.Forms.ToolStripButton _DruckenToolStripButton;
        private System.Windows.Forms.ToolStripButton _EinfügenToolStripButton;
        private System.Windows.Forms.ToolStripMenuItem _FBClosewindowToolStripMenuItem;
        private System.Windows.Forms.ToolStripMenuItem _FBHELPToolStripMenuItem;
        private System.Windows.Forms.ToolStripMenuItem _FBHelpFBDetailToolStripMenuItem;
        private System.Windows.Forms.ToolStripMenuItem _FBHelpMainToolStripMenuItem;
        private ToolStripMenuItem _FBIMPORTToolStripMenuItem;
        private ToolStripMenuItem _FBINOUTParameterToolStripMenuItem;
        private ToolStripMenuItem _FBINParameterToolStripMenuItem;
        private System.Windows.Forms.ToolStripMenuItem _FBManagerCopyToolStripMenuItem;
        private System.Windows.Forms.ToolStripMenuItem _FBManagerCopyToolStripMenuItem1;
        private System.Windows.Forms.ToolStripMenuItem _FBManagerDeleteToolStripMenuItem;
        private System.Windows.Forms.ToolStripMenuItem _FBManagerNEUAnlegenToolStripMenuItem;
        private System.Windows.Forms.ToolStripMenuItem _FBManagerPasteToolStripMenuItem;
        private System.Windows.Forms.ToolStripMenuItem _FBManagerPasteToolStripMenuItem1;
        private System.Windows.Forms.ToolStripMenuItem _FBManagerPrintToolStripMenuItem;
        private System.Windows.Forms.ToolStripMenuItem _FBNummerierenToolStripMenuItem1;
        private ToolStripMenuItem _FBOUTParameterToolStripMenuItem;
        private System.Windows.Forms.ToolStripMenuItem _FBToolStripMenuItem;
        private System.Windows.Forms.DataGridViewTextBoxColumn _FB_Description1;
        private DataGridViewTextBoxColumn _FB_INPUT_1;
        private DataGridViewTextBoxColumn _FB_Kategorie;
        private DataGridViewTextBoxColumn _FB_Name1;
        private System.Windows.Forms.DataGridViewTextBoxColumn _FB_Nr1;
        private System.Windows.Forms.ToolStripTextBox _FB_PrivateDescription;
        private DataGridViewTextBoxColumn _FB_Trigger1;
        private ToolStripMenuItem _FieldchangePVAutoToolStripMenuItem_IN;
        private ToolStripMenuItem _FieldchangePVAutoToolStripMenuItem_IN_OUT;
        private ToolStripMenuItem _FieldchangePVAutoToolStripMenuItem_OUT;
        private ToolStripMenuItem _FieldchangePVBitStructureToolStripMenuItem_IN;
        private ToolStripMenuItem _FieldchangePVBitStructureToolStripMenuItem_IN_OUT;
        private ToolStripMenuItem _FieldchangePVBitStructureToolStripMenuItem_OUT;
        private ToolStripMenuItem _FieldchangePVToolStripMenuItem;
        private System.Windows.Forms.ToolStripButton _HilfeToolStripButton;
        private System.Windows.Forms.ToolStripButton _KopierenToolStripButton;
        private System.Windows.Forms.Label _Label1;
        private System.Windows.Forms.MenuStrip _MenuStrip1;
        private System.Windows.Forms.ToolStripButton _NeuToolStripButton;
        private System.Windows.Forms.PictureBox _PictureBox1;
        private ToolStripButton _SAVEToolStripButton;
        private System.Windows.Forms.SplitContainer _SplitContainer1;
        private System.Windows.Forms.TextBox _TextBox1;
        /// <summary>
        /// This is a Windows Forms timer, so Tick is raised on the UI thread. Timer1_Tick is
        /// connected to it only through the Timer1 property.
        /// </summary>
        private Timer _Timer1;
        private System.Windows.Forms.ToolStrip _ToolStrip1;
        private System.Windows.Forms.ToolStripButton _ToolStripButton1;
        private System.Windows.Forms.ToolStripButton _ToolStripButton_VDF;
        private System.Windows.Forms.ToolStripLabel _ToolStripLabel_Bezeichnung;
        private System.Windows.Forms.ToolStripLabel _ToolStripLabel_FBNR;
        private System.Windows.Forms.ToolStripSeparator _ToolStripSeparator1;
        private System.Windows.Forms.ToolStripSeparator _ToolStripSeparator12;
        private System.Windows.Forms.ToolStripSeparator _ToolStripSeparator2;
        private System.Windows.Forms.ToolStripSeparator _ToolStripSeparator3;
        private System.Windows.Forms.ToolStripSeparator _ToolStripSeparator4;
        private System.Windows.Forms.ToolStripSeparator _ToolStripSeparator5;
        private ToolStripSeparator _ToolStripSeparator6;
        private System.Windows.Forms.ToolStripSeparator _ToolStripSeparator7;
        private ToolStripSeparator _ToolStripSeparator8;
        private ToolStripSeparator _ToolStripSeparator9;
        private System.Windows.Forms.ToolStripTextBox _ToolStripTextBox_VDF;
        private System.Windows.Forms.ToolStripLabel _ToolStrip_VDF_gleich_eins;
        private ToolStripMenuItem _VDFGruppeToolStripMenuItem_IN;
        private ToolStripMenuItem _VDFGruppeToolStripMenuItem_IN_OUT;
        private ToolStripMenuItem _VDFGruppeToolStripMenuItem_OUT;
        private ToolStripMenuItem _VDFOffsetToolStripMenuItem_IN;
        private ToolStripMenuItem _VDFOffsetToolStripMenuItem_IN_OUT;
        private ToolStripMenuItem _VDFOffsetToolStripMenuItem_OUT;
        private ToolStripMenuItem _VDFPVToolStripMenuItem_IN;
        private ToolStripMenuItem _VDFPVToolStripMenuItem_IN_OUT;
        private ToolStripMenuItem _VDFPVToolStripMenuItem_OUT;
        private System.Windows.Forms.ToolStripMenuItem _ZuordnenToolStripMenuItem;
        private System.Windows.Forms.ToolStripMenuItem _ZuordnungAufhebenToolStripMenuItem;
        private System.Windows.Forms.Button _btnCancel;
        private System.Windows.Forms.Button _btnOK;
        private System.Windows.Forms.DataGridView _dgv_FB_List;
        private System.Windows.Forms.ToolStripSeparator _toolStripSeparator;

        /// <summary>
        /// Plain wrapper: the getter returns the backing field and the setter stores the value
        /// without subscribing to any event.
        /// </summary>
        internal virtual DataGridViewTextBoxColumn FB_Name1
        {
            get
            {
                return _FB_Name1;
            }

            // Synchronized on an instance setter locks on this form object while the setter runs,
            // so two threads cannot assign at the same moment. The getter takes no lock.
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _FB_Name1 = value;
            }
        }

        /// <summary>
        /// Same plain pattern as FB_Name1, storing _FB_Trigger1 with no event wiring.
        /// </summary>
        internal virtual DataGridViewTextBoxColumn FB_Trigger1
        {
            get
            {
                return _FB_Trigger1;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _FB_Trigger1 = value;
            }
        }

        /// <summary>
        /// Plain wrapper for _FB_INPUT_1. Nothing is subscribed when it is assigned.
        /// </summary>
        internal virtual DataGridViewTextBoxColumn FB_INPUT_1
        {
            get
            {
                return _FB_INPUT_1;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _FB_INPUT_1 = value;
            }
        }

        /// <summary>
        /// Plain wrapper for _FB_Kategorie. Nothing is subscribed when it is assigned.
        /// </summary>
        internal virtual DataGridViewTextBoxColumn FB_Kategorie
        {
            get
            {
                return _FB_Kategorie;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _FB_Kategorie = value;
            }
        }

        /// <summary>
        /// Assigning this property is what connects Timer1_Tick. The previous timer, if any, loses
        /// the handler before the new one gains it, so through this property only the currently
        /// stored timer carries it.
        /// </summary>
        internal virtual Timer Timer1
        {
            get
            {
                return _Timer1;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                // A new delegate is created on each call and still removes the earlier
                // subscription, because delegates compare equal when they wrap the same method on
                // the same target.
                EventHandler handler = new EventHandler(Timer1_Tick);
                // The null checks let the property start from null and be set to null without
                // throwing. In that case only the detach or only the attach step runs.
                if (_Timer1 != null)
                {
                    _Timer1.Tick -= handler;
                }

                // The old reference is used for the detach before it is overwritten here,
                // otherwise the previous timer would keep raising Timer1_Tick.
                _Timer1 = value;
                if (_Timer1 != null)
                {
                    _Timer1.Tick += handler;
                }
            }
        }

        /// <summary>
        /// Connects FBIMPORTToolStripMenuItem_Click to the item's Click in the same
        /// detach-then-attach way as Timer1. Assigning the same item twice still leaves one
        /// subscription, because the removal runs before the addition.
        /// </summary>
        internal virtual ToolStripMenuItem FBIMPORTToolStripMenuItem
        {
            get
            {
                return _FBIMPORTToolStripMenuItem;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler handler = new EventHandler(FBIMPORTToolStripMenuItem_Click);
                if (_FBIMPORTToolStripMenuItem != null)
                {
                    _FBIMPORTToolStripMenuItem.Click -= handler;
                }

                _FBIMPORTToolStripMenuItem = value;
                if (_FBIMPORTToolStripMenuItem != null)
                {
                    _FBIMPORTToolStripMenuItem.Click += handler;
                }
            }
        }

        /// <summary>
        /// This setter attaches no handler, unlike the _IN, _OUT and _IN_OUT items further down.
        /// </summary>
        internal virtual ToolStripMenuItem FieldchangePVToolStripMenuItem
        {
            get
            {
                return _FieldchangePVToolStripMenuItem;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _FieldchangePVToolStripMenuItem = value;
            }
        }

        /// <summary>
        /// The IN, OUT and IN_OUT parameter items are stored by their setters without any event
        /// wiring.
        /// </summary>
        internal virtual ToolStripMenuItem FBINParameterToolStripMenuItem
        {
            get
            {
                return _FBINParameterToolStripMenuItem;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _FBINParameterToolStripMenuItem = value;
            }
        }

        internal virtual ToolStripMenuItem FBOUTParameterToolStripMenuItem
        {
            get
            {
                return _FBOUTParameterToolStripMenuItem;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _FBOUTParameterToolStripMenuItem = value;
            }
        }

        internal virtual ToolStripMenuItem FBINOUTParameterToolStripMenuItem
        {
            get
            {
                return _FBINOUTParameterToolStripMenuItem;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _FBINOUTParameterToolStripMenuItem = value;
            }
        }

        /// <summary>
        /// Assigning this connects VDFGruppeToolStripMenuItem_IN_Click. Each of the IN, OUT and
        /// IN_OUT variants has its own handler, so the three entries call different methods even
        /// though their wiring code is identical.
        /// </summary>
        internal virtual ToolStripMenuItem VDFGruppeToolStripMenuItem_IN
        {
            get
            {
                return _VDFGruppeToolStripMenuItem_IN;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                // The handler is built once and used for both the removal from the old item and
                // the addition to the new one.
                EventHandler handler = new EventHandler(VDFGruppeToolStripMenuItem_IN_Click);
                if (_VDFGruppeToolStripMenuItem_IN != null)
                {
                    _VDFGruppeToolStripMenuItem_IN.Click -= handler;
                }

                _VDFGruppeToolStripMenuItem_IN = value;
                if (_VDFGruppeToolStripMenuItem_IN != null)
                {
                    _VDFGruppeToolStripMenuItem_IN.Click += handler;
                }
            }
        }

        /// <summary>
        /// Connects VDFPVToolStripMenuItem_IN_Click on assignment. Setting null only detaches it
        /// from the previous item.
        /// </summary>
        internal virtual ToolStripMenuItem VDFPVToolStripMenuItem_IN
        {
            get
            {
                return _VDFPVToolStripMenuItem_IN;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler handler = new EventHandler(VDFPVToolStripMenuItem_IN_Click);
                if (_VDFPVToolStripMenuItem_IN != null)
                {
                    _VDFPVToolStripMenuItem_IN.Click -= handler;
                }

                _VDFPVToolStripMenuItem_IN = value;
                if (_VDFPVToolStripMenuItem_IN != null)
                {
                    _VDFPVToolStripMenuItem_IN.Click += handler;
                }
            }
        }

        /// <summary>
        /// OUT variant of the VDF group item. Its clicks reach VDFGruppeToolStripMenuItem_OUT_Click
        /// once the item is assigned here.
        /// </summary>
        internal virtual ToolStripMenuItem VDFGruppeToolStripMenuItem_OUT
        {
            get
            {
                return _VDFGruppeToolStripMenuItem_OUT;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler handler = new EventHandler(VDFGruppeToolStripMenuItem_OUT_Click);
                if (_VDFGruppeToolStripMenuItem_OUT != null)
                {
                    _VDFGruppeToolStripMenuItem_OUT.Click -= handler;
                }

                _VDFGruppeToolStripMenuItem_OUT = value;
                if (_VDFGruppeToolStripMenuItem_OUT != null)
                {
                    _VDFGruppeToolStripMenuItem_OUT.Click += handler;
                }
            }
        }

        /// <summary>
        /// OUT variant of the VDF PV item, wired to VDFPVToolStripMenuItem_OUT_Click with the same
        /// remove-then-add order.
        /// </summary>
        internal virtual ToolStripMenuItem VDFPVToolStripMenuItem_OUT
        {
            get
            {
                return _VDFPVToolStripMenuItem_OUT;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler handler = new EventHandler(VDFPVToolStripMenuItem_OUT_Click);
                if (_VDFPVToolStripMenuItem_OUT != null)
                {
                    _VDFPVToolStripMenuItem_OUT.Click -= handler;
                }

                _VDFPVToolStripMenuItem_OUT = value;
                if (_VDFPVToolStripMenuItem_OUT != null)
                {
                    _VDFPVToolStripMenuItem_OUT.Click += handler;
                }
            }
        }

        /// <summary>
        /// IN_OUT variant of the VDF group item, wired to VDFGruppeToolStripMenuItem_IN_OUT_Click.
        /// </summary>
        internal virtual ToolStripMenuItem VDFGruppeToolStripMenuItem_IN_OUT
        {
            get
            {
                return _VDFGruppeToolStripMenuItem_IN_OUT;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler handler = new EventHandler(VDFGruppeToolStripMenuItem_IN_OUT_Click);
                if (_VDFGruppeToolStripMenuItem_IN_OUT != null)
                {
                    _VDFGruppeToolStripMenuItem_IN_OUT.Click -= handler;
                }

                _VDFGruppeToolStripMenuItem_IN_OUT = value;
                if (_VDFGruppeToolStripMenuItem_IN_OUT != null)
                {
                    _VDFGruppeToolStripMenuItem_IN_OUT.Click += handler;
                }
            }
        }

        /// <summary>
        /// IN_OUT variant of the VDF PV item. Replacing the item moves
        /// VDFPVToolStripMenuItem_IN_OUT_Click from the old item to the new one.
        /// </summary>
        internal virtual ToolStripMenuItem VDFPVToolStripMenuItem_IN_OUT
        {
            get
            {
                return _VDFPVToolStripMenuItem_IN_OUT;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler handler = new EventHandler(VDFPVToolStripMenuItem_IN_OUT_Click);
                if (_VDFPVToolStripMenuItem_IN_OUT != null)
                {
                    _VDFPVToolStripMenuItem_IN_OUT.Click -= handler;
                }

                _VDFPVToolStripMenuItem_IN_OUT = value;
                if (_VDFPVToolStripMenuItem_IN_OUT != null)
                {
                    _VDFPVToolStripMenuItem_IN_OUT.Click += handler;
                }
            }
        }

        /// <summary>
        /// First of three VDF offset items, one each for IN, OUT and IN_OUT, each with its own
        /// Click handler. Here the handler is VDFOffsetToolStripMenuItem_IN_Click.
        /// </summary>
        internal virtual ToolStripMenuItem VDFOffsetToolStripMenuItem_IN
        {
            get
            {
                return _VDFOffsetToolStripMenuItem_IN;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler handler = new EventHandler(VDFOffsetToolStripMenuItem_IN_Click);
                if (_VDFOffsetToolStripMenuItem_IN != null)
                {
                    _VDFOffsetToolStripMenuItem_IN.Click -= handler;
                }

                _VDFOffsetToolStripMenuItem_IN = value;
                if (_VDFOffsetToolStripMenuItem_IN != null)
                {
                    _VDFOffsetToolStripMenuItem_IN.Click += handler;
                }
            }
        }

        /// <summary>
        /// OUT offset item. VDFOffsetToolStripMenuItem_OUT_Click is attached only after any earlier
        /// item has lost it.
        /// </summary>
        internal virtual ToolStripMenuItem VDFOffsetToolStripMenuItem_OUT
        {
            get
            {
                return _VDFOffsetToolStripMenuItem_OUT;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler handler = new EventHandler(VDFOffsetToolStripMenuItem_OUT_Click);
                if (_VDFOffsetToolStripMenuItem_OUT != null)
                {
                    _VDFOffsetToolStripMenuItem_OUT.Click -= handler;
                }

                _VDFOffsetToolStripMenuItem_OUT = value;
                if (_VDFOffsetToolStripMenuItem_OUT != null)
                {
                    _VDFOffsetToolStripMenuItem_OUT.Click += handler;
                }
            }
        }

        /// <summary>
        /// IN_OUT offset item, wired to VDFOffsetToolStripMenuItem_IN_OUT_Click.
        /// </summary>
        internal virtual ToolStripMenuItem VDFOffsetToolStripMenuItem_IN_OUT
        {
            get
            {
                return _VDFOffsetToolStripMenuItem_IN_OUT;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler handler = new EventHandler(VDFOffsetToolStripMenuItem_IN_OUT_Click);
                if (_VDFOffsetToolStripMenuItem_IN_OUT != null)
                {
                    _VDFOffsetToolStripMenuItem_IN_OUT.Click -= handler;
                }

                _VDFOffsetToolStripMenuItem_IN_OUT = value;
                if (_VDFOffsetToolStripMenuItem_IN_OUT != null)
                {
                    _VDFOffsetToolStripMenuItem_IN_OUT.Click += handler;
                }
            }
        }

        /// <summary>
        /// Separators raise no events that this form uses, so these setters only store the
        /// reference.
        /// </summary>
        internal virtual ToolStripSeparator ToolStripSeparator9
        {
            get
            {
                return _ToolStripSeparator9;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _ToolStripSeparator9 = value;
            }
        }

        internal virtual ToolStripSeparator ToolStripSeparator8
        {
            get
            {
                return _ToolStripSeparator8;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _ToolStripSeparator8 = value;
            }
        }

        internal virtual ToolStripSeparator ToolStripSeparator6
        {
            get
            {
                return _ToolStripSeparator6;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _ToolStripSeparator6 = value;
            }
        }

        /// <summary>
        /// Automatic field-change item for IN. Assigning it subscribes
        /// FieldchangePVAutoToolStripMenuItem_IN_Click, and reassigning moves that subscription.
        /// </summary>
        internal virtual ToolStripMenuItem FieldchangePVAutoToolStripMenuItem_IN
        {
            get
            {
                return _FieldchangePVAutoToolStripMenuItem_IN;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler handler = new EventHandler(FieldchangePVAutoToolStripMenuItem_IN_Click);
                if (_FieldchangePVAutoToolStripMenuItem_IN != null)
                {
                    _FieldchangePVAutoToolStripMenuItem_IN.Click -= handler;
                }

                _FieldchangePVAutoToolStripMenuItem_IN = value;
                if (_FieldchangePVAutoToolStripMenuItem_IN != null)
                {
                    _FieldchangePVAutoToolStripMenuItem_IN.Click += handler;
                }
            }
        }

        /// <summary>
        /// OUT counterpart, wired to FieldchangePVAutoToolStripMenuItem_OUT_Click.
        /// </summary>
        internal virtual ToolStripMenuItem FieldchangePVAutoToolStripMenuItem_OUT
        {
            get
            {
                return _FieldchangePVAutoToolStripMenuItem_OUT;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler handler = new EventHandler(FieldchangePVAutoToolStripMenuItem_OUT_Click);
                if (_FieldchangePVAutoToolStripMenuItem_OUT != null)
                {
                    _FieldchangePVAutoToolStripMenuItem_OUT.Click -= handler;
                }

                _FieldchangePVAutoToolStripMenuItem_OUT = value;
                if (_FieldchangePVAutoToolStripMenuItem_OUT != null)
                {
                    _FieldchangePVAutoToolStripMenuItem_OUT.Click += handler;
                }
            }
        }

        /// <summary>
        /// IN_OUT counterpart, wired to FieldchangePVAutoToolStripMenuItem_IN_OUT_Click.
        /// </summary>
        internal virtual ToolStripMenuItem FieldchangePVAutoToolStripMenuItem_IN_OUT
        {
            get
            {
                return _FieldchangePVAutoToolStripMenuItem_IN_OUT;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler handler = new EventHandler(FieldchangePVAutoToolStripMenuItem_IN_OUT_Click);
                if (_FieldchangePVAutoToolStripMenuItem_IN_OUT != null)
                {
                    _FieldchangePVAutoToolStripMenuItem_IN_OUT.Click -= handler;
                }

                _FieldchangePVAutoToolStripMenuItem_IN_OUT = value;
                if (_FieldchangePVAutoToolStripMenuItem_IN_OUT != null)
                {
                    _FieldchangePVAutoToolStripMenuItem_IN_OUT.Click += handler;
                }
            }
        }

        /// <summary>
        /// Bit-structure field-change item for IN. Unlike the parent
        /// FieldchangePVToolStripMenuItem, this item gets a Click handler on assignment.
        /// </summary>
        internal virtual ToolStripMenuItem FieldchangePVBitStructureToolStripMenuItem_IN
        {
            get
            {
                return _FieldchangePVBitStructureToolStripMenuItem_IN;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler handler = new EventHandler(FieldchangePVBitStructureToolStripMenuItem_IN_Click);
                if (_FieldchangePVBitStructureToolStripMenuItem_IN != null)
                {
                    _FieldchangePVBitStructureToolStripMenuItem_IN.Click -= handler;
                }

                _FieldchangePVBitStructureToolStripMenuItem_IN = value;
                if (_FieldchangePVBitStructureToolStripMenuItem_IN != null)
                {
                    _FieldchangePVBitStructureToolStripMenuItem_IN.Click += handler;
                }
            }
        }

        /// <summary>
        /// OUT bit-structure item, wired to FieldchangePVBitStructureToolStripMenuItem_OUT_Click.
        /// </summary>
        internal virtual ToolStripMenuItem FieldchangePVBitStructureToolStripMenuItem_OUT
        {
            get
            {
                return _FieldchangePVBitStructureToolStripMenuItem_OUT;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler handler = new EventHandler(FieldchangePVBitStructureToolStripMenuItem_OUT_Click);
                if (_FieldchangePVBitStructureToolStripMenuItem_OUT != null)
                {
                    _FieldchangePVBitStructureToolStripMenuItem_OUT.Click -= handler;
                }

                _FieldchangePVBitStructureToolStripMenuItem_OUT = value;
                if (_FieldchangePVBitStructureToolStripMenuItem_OUT != null)
                {
                    _FieldchangePVBitStructureToolStripMenuItem_OUT.Click += handler;
                }
            }
        }

        /// <summary>
        /// IN_OUT bit-structure item, wired to
        /// FieldchangePVBitStructureToolStripMenuItem_IN_OUT_Click.
        /// </summary>
        internal virtual ToolStripMenuItem FieldchangePVBitStructureToolStripMenuItem_IN_OUT
        {
            get
            {
                return _FieldchangePVBitStructureToolStripMenuItem_IN_OUT;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler handler = new EventHandler(FieldchangePVBitStructureToolStripMenuItem_IN_OUT_Click);
                if (_FieldchangePVBitStructureToolStripMenuItem_IN_OUT != null)
                {
                    _FieldchangePVBitStructureToolStripMenuItem_IN_OUT.Click -= handler;
                }

                _FieldchangePVBitStructureToolStripMenuItem_IN_OUT = value;
                if (_FieldchangePVBitStructureToolStripMenuItem_IN_OUT != null)
                {
                    _FieldchangePVBitStructureToolStripMenuItem_IN_OUT.Click += handler;
                }
            }
        }

        /// <summary>
        /// Communication PV move item for IN. CommunicationPVMoveToolStripMenuItem_IN_Click is
        /// attached to whichever item is stored.
        /// </summary>
        internal virtual ToolStripMenuItem CommunicationPVMoveToolStripMenuItem_IN
        {
            get
            {
                return _CommunicationPVMoveToolStripMenuItem_IN;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler handler = new EventHandler(CommunicationPVMoveToolStripMenuItem_IN_Click);
                if (_CommunicationPVMoveToolStripMenuItem_IN != null)
                {
                    _CommunicationPVMoveToolStripMenuItem_IN.Click -= handler;
                }

                _CommunicationPVMoveToolStripMenuItem_IN = value;
                if (_CommunicationPVMoveToolStripMenuItem_IN != null)
                {
                    _CommunicationPVMoveToolStripMenuItem_IN.Click += handler;
                }
            }
        }

        /// <summary>
        /// OUT variant, wired to CommunicationPVMoveToolStripMenuItem_OUT_Click.
        /// </summary>
        internal virtual ToolStripMenuItem CommunicationPVMoveToolStripMenuItem_OUT
        {
            get
            {
                return _CommunicationPVMoveToolStripMenuItem_OUT;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler handler = new EventHandler(CommunicationPVMoveToolStripMenuItem_OUT_Click);
                if (_CommunicationPVMoveToolStripMenuItem_OUT != null)
                {
                    _CommunicationPVMoveToolStripMenuItem_OUT.Click -= handler;
                }

                _CommunicationPVMoveToolStripMenuItem_OUT = value;
                if (_CommunicationPVMoveToolStripMenuItem_OUT != null)
                {
                    _CommunicationPVMoveToolStripMenuItem_OUT.Click += handler;
                }
            }
        }

        /// <summary>
        /// IN_OUT variant, wired to CommunicationPVMoveToolStripMenuItem_IN_OUT_Click.
        /// </summary>
        internal virtual ToolStripMenuItem CommunicationPVMoveToolStripMenuItem_IN_OUT
        {
            get
            {
                return _CommunicationPVMoveToolStripMenuItem_IN_OUT;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler handler = new EventHandler(CommunicationPVMoveToolStripMenuItem_IN_OUT_Click);
                if (_CommunicationPVMoveToolStripMenuItem_IN_OUT != null)
                {
                    _CommunicationPVMoveToolStripMenuItem_IN_OUT.Click -= handler;
                }

                _CommunicationPVMoveToolStripMenuItem_IN_OUT = value;
                if (_CommunicationPVMoveToolStripMenuItem_IN_OUT != null)
                {
                    _CommunicationPVMoveToolStripMenuItem_IN_OUT.Click += handler;
                }
            }
        }

        /// <summary>
        /// Wires SAVEToolStripButton_Click to the toolbar button. Because the removal runs before
        /// the addition, one click runs the save handler once even after the button is reassigned.
        /// </summary>
        internal virtual ToolStripButton SAVEToolStripButton
        {
            get
            {
                return _SAVEToolStripButton;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler handler = new EventHandler(SAVEToolStripButton_Click);
                if (_SAVEToolStripButton != null)
                {
                    _SAVEToolStripButton.Click -= handler;
                }

                _SAVEToolStripButton = value;
                if (_SAVEToolStripButton != null)
                {
                    _SAVEToolStripButton.Click += handler;
                }
            }
        }

        /// <summary>
        /// Returns the existing editor while it is alive. Before first use, or once that form has
        /// been disposed, it builds a new form and remembers it. Two calls in a row with no
        /// disposal in between return the same object, so its fields, such as glbFB, persist
        /// between them.
        /// </summary>
        public static frm_FB_EDITOR getInstance()
        {
            // IsDisposed is checked because a disposed form cannot be shown again. Without the
            // check, a closed editor would be handed back.
            if (CurrentInstance != null && !CurrentInstance.IsDisposed)
                return CurrentInstance;

            CurrentInstance = new frm_FB_EDITOR();
            return CurrentInstance;
        }

        /// <summary>
        /// Builds one element of a function-block drawing. ControlType picks the control class and
        /// its look, Info becomes the Tag, Text the caption, and x, y, w, h the bounds in the
        /// future parent's coordinates. Only PV_AUSWAHL_Text uses Backcolor. Example: LabelRight
        /// with Text "IN1" and bounds 10, 20, 60, 15 gives a right-aligned transparent Label
        /// reading IN1 with Left 10, Top 20, Width 60 and Height 15.
        /// </summary>
        public Control CreateFBControl(ControllTypes ControlType, string Info, string Text, int x, int y, int w, int h, System.Drawing.Color Backcolor)
        {
            Control NewControl;
            switch (ControlType)
            {
                // The three label kinds differ only in TextAlign: TopLeft, TopRight or TopCenter.
                // All three have a transparent background, so whatever the parent paints behind
                // them shows through.
                case ControllTypes.LabelLeft:
                    {
                        NewControl = new Label();
                        ((Label)NewControl).TextAlign = System.Drawing.ContentAlignment.TopLeft;
                        ((Label)NewControl).BackColor = Color.Transparent;
                        break;
                    }

                case ControllTypes.LabelRight:
                    {
                        NewControl = new Label();
                        ((Label)NewControl).TextAlign = System.Drawing.ContentAlignment.TopRight;
                        ((Label)NewControl).BackColor = Color.Transparent;
                        break;
                    }

                case ControllTypes.LabelMiddle:
                    {
                        NewControl = new Label();
                        ((Label)NewControl).TextAlign = System.Drawing.ContentAlignment.TopCenter;
                        ((Label)NewControl).BackColor = Color.Transparent;
                        break;
                    }

                // Editable field that centres its text and takes the caller's back colour. Its
                // focus and key events go to the FB_TextBox_* handlers, which receive the
                // particular field as sender.
                case ControllTypes.PV_AUSWAHL_Text:
                    {
                        NewControl = new TextBox();
                        ((TextBox)NewControl).TextAlign = System.Windows.Forms.HorizontalAlignment.Center;
                        ((TextBox)NewControl).BackColor = Backcolor;
                        // These subscriptions are added with no matching removal in this method,
                        // so they last as long as the control does.
                        NewControl.GotFocus += new EventHandler(FB_TextBox_GotFocus);
                        NewControl.LostFocus += new EventHandler(FB_TextBox_LostFocus);
                        NewControl.KeyPress += new KeyPressEventHandler(FB_TextBox_Keypress);
                        NewControl.KeyUp += new KeyEventHandler(FB_TextBox_KeyUp);
                        break;
                    }

                // A button with a fixed bold 10-point Times New Roman font. Both MouseDown and
                // Click go to the form, and Windows Forms raises MouseDown on the press, before
                // Click.
                case ControllTypes.PV_AUSWAHL_Button:
                    {
                        NewControl = new Button();
                        ((Button)NewControl).FlatStyle = System.Windows.Forms.FlatStyle.Standard;
                        ((Button)NewControl).Font = new System.Drawing.Font("Times New Roman", 10f, FontStyle.Bold);
                        NewControl.Click += new EventHandler(FB_Button_Click);
                        NewControl.MouseDown += new MouseEventHandler(FB_Button_Mousedown);
                        break;
                    }

                // Borderless PictureBox. Its bounds come from the shared assignments after the
                // switch.
                case ControllTypes.Box:
                    {
                        NewControl = new PictureBox();
                        ((PictureBox)NewControl).BorderStyle = BorderStyle.None;
                        var useRoundedBox = false;
                        if (useRoundedBox)
                        {
                            ((PictureBox)NewControl).Region = new System.Drawing.Region(RoundedRec(0, 0, checked(w - 10), checked(h - 10)));
                        }
                        break;
                    }

                // A line is a Label filled by its back colour and sized by w and h, black with a
                // single border by default.
                case ControllTypes.Line:
                    {
                        NewControl = new Label();
                        ((Label)NewControl).BorderStyle = BorderStyle.FixedSingle;
                        NewControl.BackColor = Color.Black;
                        NewControl.ForeColor = Color.Black;
                        // Text selects the colour: "NEEDED" gives a borderless green bar,
                        // "OPTIONAL" a borderless orange bar, and any other value stays black. The
                        // comparison is binary, so "needed" in lower case stays black.
                        // CompareString treats null like an empty string, so a null Text does not
                        // throw here.
                        if (Operators.CompareString(Text, "NEEDED", false) == 0)
                        {
                            ((Label)NewControl).BorderStyle = BorderStyle.None;
                            NewControl.BackColor = Color.Green;
                            NewControl.ForeColor = Color.Green;
                        }

                        if (Operators.CompareString(Text, "OPTIONAL", false) == 0)
                        {
                            ((Label)NewControl).BorderStyle = BorderStyle.None;
                            NewControl.BackColor = Color.Orange;
                            NewControl.ForeColor = Color.Orange;
                        }

                        // Cleared only after both tests have read it, so the shared assignment
                        // below writes an empty caption for every line.
                        Text = "";
                        // Reading Length requires a non-null Info for lines. With an empty Info
                        // this step is skipped.
                        if (Info.Length > 0)
                        {
                            NewControl.Tag = Info;
                        }
                        break;
                    }

                // Any other ControlType gives a bare Control with no look of its own, still
                // positioned and sized by the shared code below.
                default:
                    {
                        NewControl = new Control();
                        break;
                    }
            }

            // Shared tail for every kind. For text boxes Text is the initial value, and for
            // buttons and labels it is the caption.
            NewControl.Text = Text;
            // Every kind gets Info as its Tag, so event handlers can read it back from the sender.
            NewControl.Tag = Info;
            // Left and Top are relative to whichever container the caller later adds the control
            // to, because this method adds it nowhere.
            NewControl.Left = x;
            NewControl.Top = y;
            NewControl.Width = w;
            NewControl.Height = h;
            // Runs while the new control has not yet been added anywhere by this method.
            NewControl.BringToFront();
            return NewControl;
        }

        /// <summary>
        /// Judges one typed character for a numeric field. It accepts digits 0 to 9, the signs +
        /// and -, the decimal point, and the Backspace and Enter characters, so deleting and
        /// confirming stay possible when the result filters key presses. Each key is judged alone,
        /// so "1.2.3" or "5-" passes key by key. For example, '7' gives true and 'a' gives false.
        /// </summary>
        private bool CheckNumeric(char e)
        {
            switch (e)
            {
                // '\b' is Backspace and '\r' is the Enter key as KeyPress delivers it.
                case '\b':
                case '\r':
                case '+':
                case '-':
                case '.':
                case '0':
                case '1':
                case '2':
                case '3':
                case '4':
                case '5':
                case '6':
                case '7':
                case '8':
                case '9':
                    {
                        return true;
                    }

                // Everything else returns false, including the space, the comma and other control
                // characters such as Tab.
                default:
                    {
                        return false;
                    }
            }
        }
    }
}
