/*
 * Sets up the application's main window. The constructor hooks the form's own closing, help, key
 * and load events, gives several fields their starting values and only then calls
 * InitializeComponent, so those fields already exist when it runs. Each wrapper property below
 * holds a menu item, timer or dialog in a private field. When a new instance is assigned, the
 * setter first unhooks this form's handlers from the old instance and then hooks them to the new
 * one, so handlers always follow the current control. Dispose releases the components container
 * before handing off to the base form.
 */
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using System.Diagnostics;
using System.Windows.Forms;
using System.Xml;
using System.Xml.Schema;
using VB = Microsoft.VisualBasic;
namespace ValvoTra
{
    public partial class frmMain : System.Windows.Forms.Form
    {
        /// <summary>
        /// Subscriptions and field setup come before InitializeComponent, so anything
        /// InitializeComponent triggers already finds the undo stack, the XML settings and the init
        /// flags in place.
        /// </summary>
        public frmMain()
        {
            // The form subscribes to its own events, so these handlers live exactly as long as the
            // form and need no unhooking in Dispose.
            FormClosed += frmMain_FormClosed;
            FormClosing += frmMain_FormClosing;
            HelpRequested += frmMain_HelpRequested;
            KeyDown += frmMain_KeyDown;

            // Load is routed to MDI_Load rather than a handler named after this form; the handler
            // runs when the form is first shown, well after the constructor returns.
            Load += MDI_Load;

            // The help topic starts at 0 before any help request or key handler has had a chance
            // to change it.
            m_HelpTopicID = 0;

            // A fresh stack is created for each constructed form, passing 256 to its constructor;
            // what that number limits is decided inside UndoRedoStack.
            _undoRedoStack = new UndoRedoStack(256);
            // Created with library defaults; any validation or schema options must be set on this
            // object before it is handed to an XmlReader, because XmlReader.Create uses the
            // settings as they are at that moment.
            Mysettings = new XmlReaderSettings();
            // Starts false, so nothing is treated as changed at startup unless some later code
            // sets it.
            _forceChangeFlagOnStartup = false;
            // StaticLocalInitFlag is the Visual Basic runtime's guard for a Static local that must
            // be initialized only once; pr and pu have to exist before any method that checks them
            // runs, which is why they are created here.
            pr = new Microsoft.VisualBasic.CompilerServices.StaticLocalInitFlag();
            pu = new Microsoft.VisualBasic.CompilerServices.StaticLocalInitFlag();
            // InitializeComponent comes last so that the fields set above can be used by whatever
            // it creates or triggers.
            InitializeComponent();
        }

        // Die Form überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
        [System.Diagnostics.DebuggerNonUserCode()]
        protected override void Dispose(bool disposing)
        {
            // Managed resources are released only on the explicit dispose path (disposing true);
            // on the finalizer path they are left alone. The null check covers a form whose
            // components container was never created.
            if (disposing && components != null)
            {
                components.Dispose();
            }
            // The base form is disposed on both paths, whatever the value of disposing.
            base.Dispose(disposing);
        }

        /// <summary>
        /// Wrapper around a menu item: the getter returns the stored field, and the setter moves
        /// this form's event handlers to whatever instance is assigned.
        /// </summary>
        internal virtual System.Windows.Forms.ToolStripMenuItem HelpSysInfoToolStripMenuItem
        {
            get
            {
                return _HelpSysInfoToolStripMenuItem;
            }

            // Synchronized on an instance setter locks on the form object itself, so two
            // assignments to any of these properties cannot interleave on the same form; the
            // getters take no lock.
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                // Unhooking comes first so that the outgoing item no longer calls into this form.
                // If the same item is assigned twice, the remove-then-add order still leaves one
                // subscription, so a click runs each handler once, not twice.
                if (_HelpSysInfoToolStripMenuItem != null)
                {
                    _HelpSysInfoToolStripMenuItem.MouseMove -= HelpSysInfoToolStripMenuItem_MouseMove;
                    _HelpSysInfoToolStripMenuItem.Click -= HelpSysInfoToolStripMenuItem_Click;
                }
                // Assigning null is allowed: the old item is unhooked, nothing is hooked
                // afterwards, and the getter then returns null.
                _HelpSysInfoToolStripMenuItem = value;
                // MouseMove and Click are always moved together, so the item never ends up with
                // only one of its two handlers attached.
                if (_HelpSysInfoToolStripMenuItem != null)
                {
                    _HelpSysInfoToolStripMenuItem.MouseMove += HelpSysInfoToolStripMenuItem_MouseMove;
                    _HelpSysInfoToolStripMenuItem.Click += HelpSysInfoToolStripMenuItem_Click;
                }
            }
        }

        /// <summary>
        /// Same pattern, but with only a Click handler to move.
        /// </summary>
        internal virtual System.Windows.Forms.ToolStripMenuItem FBToolStripMenuItem
        {
            get
            {
                return _FBToolStripMenuItem;
            }

            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                if (_FBToolStripMenuItem != null)
                {
                    _FBToolStripMenuItem.Click -= FBToolStripMenuItem_Click;
                }
                _FBToolStripMenuItem = value;
                if (_FBToolStripMenuItem != null)
                {
                    _FBToolStripMenuItem.Click += FBToolStripMenuItem_Click;
                }
            }
        }

        /// <summary>
        /// The setter only stores the item and hooks no events here, so clicking it does nothing
        /// through this property.
        /// </summary>
        internal virtual System.Windows.Forms.ToolStripMenuItem FielddiagramsToolStripMenuItem
        {
            get
            {
                return _FielddiagramsToolStripMenuItem;
            }

            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                _FielddiagramsToolStripMenuItem = value;
            }
        }

        /// <summary>
        /// Not the same member as FieldtypechartToolStripMenuItem further down: C# names are
        /// case-sensitive, and this one has its own field and its own handler,
        /// FieldtypeChartToolStripMenuItem1_Click_1.
        /// </summary>
        internal virtual System.Windows.Forms.ToolStripMenuItem FieldtypeChartToolStripMenuItem1
        {
            get
            {
                return _FieldtypeChartToolStripMenuItem1;
            }

            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                if (_FieldtypeChartToolStripMenuItem1 != null)
                {
                    _FieldtypeChartToolStripMenuItem1.Click -= FieldtypeChartToolStripMenuItem1_Click_1;
                }
                _FieldtypeChartToolStripMenuItem1 = value;
                if (_FieldtypeChartToolStripMenuItem1 != null)
                {
                    _FieldtypeChartToolStripMenuItem1.Click += FieldtypeChartToolStripMenuItem1_Click_1;
                }
            }
        }

        /// <summary>
        /// One Click handler follows the assigned instance, using the same unhook-then-hook order.
        /// </summary>
        internal virtual System.Windows.Forms.ToolStripMenuItem FieldtypeliniendiagrammToolStripMenuItem
        {
            get
            {
                return _FieldtypeliniendiagrammToolStripMenuItem;
            }

            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                if (_FieldtypeliniendiagrammToolStripMenuItem != null)
                {
                    _FieldtypeliniendiagrammToolStripMenuItem.Click -= FieldtypeliniendiagrammToolStripMenuItem_Click;
                }
                _FieldtypeliniendiagrammToolStripMenuItem = value;
                if (_FieldtypeliniendiagrammToolStripMenuItem != null)
                {
                    _FieldtypeliniendiagrammToolStripMenuItem.Click += FieldtypeliniendiagrammToolStripMenuItem_Click;
                }
            }
        }

        /// <summary>
        /// Same single-handler pattern for the timeline item.
        /// </summary>
        internal virtual System.Windows.Forms.ToolStripMenuItem FieldtypeTimelineToolStripMenuItem
        {
            get
            {
                return _FieldtypeTimelineToolStripMenuItem;
            }

            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                if (_FieldtypeTimelineToolStripMenuItem != null)
                {
                    _FieldtypeTimelineToolStripMenuItem.Click -= FieldtypeTimelineToolStripMenuItem_Click;
                }
                _FieldtypeTimelineToolStripMenuItem = value;
                if (_FieldtypeTimelineToolStripMenuItem != null)
                {
                    _FieldtypeTimelineToolStripMenuItem.Click += FieldtypeTimelineToolStripMenuItem_Click;
                }
            }
        }

        /// <summary>
        /// Here Click is listed before MouseMove. The order of the two subscriptions has no effect,
        /// because they are on different events.
        /// </summary>
        internal virtual System.Windows.Forms.ToolStripMenuItem Project_PathopenToolStripMenuItem
        {
            get
            {
                return _Project_PathopenToolStripMenuItem;
            }

            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                if (_Project_PathopenToolStripMenuItem != null)
                {
                    // Both handlers come off the old item before the field is overwritten; once
                    // the field is overwritten, the old reference is no longer available to unhook
                    // from.
                    _Project_PathopenToolStripMenuItem.Click -= Project_PathopenToolStripMenuItem_Click;
                    _Project_PathopenToolStripMenuItem.MouseMove -= Project_PathopenToolStripMenuItem_MouseMove;
                }
                _Project_PathopenToolStripMenuItem = value;
                if (_Project_PathopenToolStripMenuItem != null)
                {
                    _Project_PathopenToolStripMenuItem.Click += Project_PathopenToolStripMenuItem_Click;
                    _Project_PathopenToolStripMenuItem.MouseMove += Project_PathopenToolStripMenuItem_MouseMove;
                }
            }
        }

        /// <summary>
        /// Click-only wrapper; the handler follows whichever item is currently stored.
        /// </summary>
        internal virtual System.Windows.Forms.ToolStripMenuItem ExportProjectSanddeleteToolStripMenuItem
        {
            get
            {
                return _ExportProjectSanddeleteToolStripMenuItem;
            }

            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                if (_ExportProjectSanddeleteToolStripMenuItem != null)
                {
                    _ExportProjectSanddeleteToolStripMenuItem.Click -= ExportProjectSanddeleteToolStripMenuItem_Click;
                }
                _ExportProjectSanddeleteToolStripMenuItem = value;
                if (_ExportProjectSanddeleteToolStripMenuItem != null)
                {
                    _ExportProjectSanddeleteToolStripMenuItem.Click += ExportProjectSanddeleteToolStripMenuItem_Click;
                }
            }
        }

        /// <summary>
        /// Two handlers, MouseMove and Click, moved as a pair like those on
        /// HelpSysInfoToolStripMenuItem.
        /// </summary>
        internal virtual System.Windows.Forms.ToolStripMenuItem AppearanceTreeviewToolStripMenuItem
        {
            get
            {
                return _AppearanceTreeviewToolStripMenuItem;
            }

            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                if (_AppearanceTreeviewToolStripMenuItem != null)
                {
                    _AppearanceTreeviewToolStripMenuItem.MouseMove -= AppearanceTreeviewToolStripMenuItem_MouseMove;
                    _AppearanceTreeviewToolStripMenuItem.Click -= AppearanceTreeviewToolStripMenuItem_Click;
                }
                _AppearanceTreeviewToolStripMenuItem = value;
                if (_AppearanceTreeviewToolStripMenuItem != null)
                {
                    _AppearanceTreeviewToolStripMenuItem.MouseMove += AppearanceTreeviewToolStripMenuItem_MouseMove;
                    _AppearanceTreeviewToolStripMenuItem.Click += AppearanceTreeviewToolStripMenuItem_Click;
                }
            }
        }

        /// <summary>
        /// Separators raise no events that this form handles, so the setter only stores the value.
        /// </summary>
        internal virtual System.Windows.Forms.ToolStripSeparator ToolStripSeparator49
        {
            get
            {
                return _ToolStripSeparator49;
            }

            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                _ToolStripSeparator49 = value;
            }
        }

        /// <summary>
        /// FrmFeldtexteVerschiebenToolStripMenuItem and the member with suffix 1 below are
        /// independent items with different Click handlers. Reassigning one does not touch the
        /// other's subscriptions.
        /// </summary>
        internal virtual System.Windows.Forms.ToolStripMenuItem FrmFeldtexteVerschiebenToolStripMenuItem
        {
            get
            {
                return _FrmFeldtexteVerschiebenToolStripMenuItem;
            }

            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                if (_FrmFeldtexteVerschiebenToolStripMenuItem != null)
                {
                    _FrmFeldtexteVerschiebenToolStripMenuItem.Click -= FrmFeldtexteVerschiebenToolStripMenuItem_Click;
                }
                _FrmFeldtexteVerschiebenToolStripMenuItem = value;
                if (_FrmFeldtexteVerschiebenToolStripMenuItem != null)
                {
                    _FrmFeldtexteVerschiebenToolStripMenuItem.Click += FrmFeldtexteVerschiebenToolStripMenuItem_Click;
                }
            }
        }

        /// <summary>
        /// Separate field and handler from the unsuffixed member above.
        /// </summary>
        internal virtual System.Windows.Forms.ToolStripMenuItem FrmFeldtexteVerschiebenToolStripMenuItem1
        {
            get
            {
                return _FrmFeldtexteVerschiebenToolStripMenuItem1;
            }

            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                if (_FrmFeldtexteVerschiebenToolStripMenuItem1 != null)
                {
                    _FrmFeldtexteVerschiebenToolStripMenuItem1.Click -= FrmFeldtexteVerschiebenToolStripMenuItem1_Click;
                }
                _FrmFeldtexteVerschiebenToolStripMenuItem1 = value;
                if (_FrmFeldtexteVerschiebenToolStripMenuItem1 != null)
                {
                    _FrmFeldtexteVerschiebenToolStripMenuItem1.Click += FrmFeldtexteVerschiebenToolStripMenuItem1_Click;
                }
            }
        }

        /// <summary>
        /// Only the Tick handler moves. Unhooking Tick from the old timer does not stop or dispose
        /// it: a timer that is still enabled keeps ticking, just without calling this form.
        /// </summary>
        internal virtual System.Windows.Forms.Timer Timer_Handle_überwachung
        {
            get
            {
                return _Timer_Handle_überwachung;
            }

            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                if (_Timer_Handle_überwachung != null)
                {
                    // Unhooked before the field changes, so ticks from the previous timer can no
                    // longer reach Timer_Handle_überwachung_Tick.
                    _Timer_Handle_überwachung.Tick -= Timer_Handle_überwachung_Tick;
                }
                _Timer_Handle_überwachung = value;
                if (_Timer_Handle_überwachung != null)
                {
                    _Timer_Handle_überwachung.Tick += Timer_Handle_überwachung_Tick;
                }
            }
        }

        /// <summary>
        /// Two-handler wrapper, same scheme as the other MouseMove plus Click items.
        /// </summary>
        internal virtual System.Windows.Forms.ToolStripMenuItem PictureNavigationToolStripMenuItem
        {
            get
            {
                return _PictureNavigationToolStripMenuItem;
            }

            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                if (_PictureNavigationToolStripMenuItem != null)
                {
                    _PictureNavigationToolStripMenuItem.MouseMove -= PictureNavigationToolStripMenuItem_MouseMove;
                    _PictureNavigationToolStripMenuItem.Click -= PictureNavigationToolStripMenuItem_Click;
                }
                _PictureNavigationToolStripMenuItem = value;
                if (_PictureNavigationToolStripMenuItem != null)
                {
                    _PictureNavigationToolStripMenuItem.MouseMove += PictureNavigationToolStripMenuItem_MouseMove;
                    _PictureNavigationToolStripMenuItem.Click += PictureNavigationToolStripMenuItem_Click;
                }
            }
        }

        /// <summary>
        /// Click-only wrapper for the select-all item.
        /// </summary>
        internal virtual System.Windows.Forms.ToolStripMenuItem field_SelectAll
        {
            get
            {
                return _field_SelectAll;
            }

            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                if (_field_SelectAll != null)
                {
                    _field_SelectAll.Click -= field_SelectAll_Click;
                }
                _field_SelectAll = value;
                if (_field_SelectAll != null)
                {
                    _field_SelectAll.Click += field_SelectAll_Click;
                }
            }
        }

        /// <summary>
        /// Click-only wrapper for the invert-selection item.
        /// </summary>
        internal virtual System.Windows.Forms.ToolStripMenuItem field_InvertSelection
        {
            get
            {
                return _field_InvertSelection;
            }

            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                if (_field_InvertSelection != null)
                {
                    _field_InvertSelection.Click -= field_InvertSelection_Click;
                }
                _field_InvertSelection = value;
                if (_field_InvertSelection != null)
                {
                    _field_InvertSelection.Click += field_InvertSelection_Click;
                }
            }
        }

        /// <summary>
        /// Plain storage, like ToolStripSeparator49: no events are wired.
        /// </summary>
        internal virtual System.Windows.Forms.ToolStripSeparator ToolStripSeparator50
        {
            get
            {
                return _ToolStripSeparator50;
            }

            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                _ToolStripSeparator50 = value;
            }
        }

        /// <summary>
        /// MouseMove and Click move together, so both always refer to the same current item.
        /// </summary>
        internal virtual System.Windows.Forms.ToolStripMenuItem FrmWhitelistToolStripMenuItem
        {
            get
            {
                return _FrmWhitelistToolStripMenuItem;
            }

            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                if (_FrmWhitelistToolStripMenuItem != null)
                {
                    _FrmWhitelistToolStripMenuItem.MouseMove -= FrmWhitelistToolStripMenuItem_MouseMove;
                    _FrmWhitelistToolStripMenuItem.Click -= FrmWhitelistToolStripMenuItem_Click;
                }
                _FrmWhitelistToolStripMenuItem = value;
                if (_FrmWhitelistToolStripMenuItem != null)
                {
                    _FrmWhitelistToolStripMenuItem.MouseMove += FrmWhitelistToolStripMenuItem_MouseMove;
                    _FrmWhitelistToolStripMenuItem.Click += FrmWhitelistToolStripMenuItem_Click;
                }
            }
        }

        /// <summary>
        /// Single Click handler following the stored item.
        /// </summary>
        internal virtual System.Windows.Forms.ToolStripMenuItem FrmFieldMoveDuplicateToolStripMenuItem
        {
            get
            {
                return _FrmFieldMoveDuplicateToolStripMenuItem;
            }

            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                if (_FrmFieldMoveDuplicateToolStripMenuItem != null)
                {
                    _FrmFieldMoveDuplicateToolStripMenuItem.Click -= FrmFieldMoveDuplicateToolStripMenuItem_Click;
                }
                _FrmFieldMoveDuplicateToolStripMenuItem = value;
                if (_FrmFieldMoveDuplicateToolStripMenuItem != null)
                {
                    _FrmFieldMoveDuplicateToolStripMenuItem.Click += FrmFieldMoveDuplicateToolStripMenuItem_Click;
                }
            }
        }

        /// <summary>
        /// Unlike Timer_Handle_überwachung, no Tick handler is wired here; assigning a timer only
        /// stores it.
        /// </summary>
        internal virtual System.Windows.Forms.Timer Timer2
        {
            get
            {
                return _Timer2;
            }

            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                _Timer2 = value;
            }
        }

        /// <summary>
        /// Click and MouseMove are removed from the old item and added to the new one in matching
        /// order.
        /// </summary>
        internal virtual System.Windows.Forms.ToolStripMenuItem CommunicationChannelQueryToolStripMenuItem
        {
            get
            {
                return _CommunicationChannelQueryToolStripMenuItem;
            }

            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                if (_CommunicationChannelQueryToolStripMenuItem != null)
                {
                    // Removing a handler that was never added has no effect, so this is harmless
                    // for an item assigned from outside that was never hooked.
                    _CommunicationChannelQueryToolStripMenuItem.Click -= CommunicationChannelQueryToolStripMenuItem_Click;
                    _CommunicationChannelQueryToolStripMenuItem.MouseMove -= CommunicationChannelQueryToolStripMenuItem_MouseMove;
                }
                _CommunicationChannelQueryToolStripMenuItem = value;
                if (_CommunicationChannelQueryToolStripMenuItem != null)
                {
                    _CommunicationChannelQueryToolStripMenuItem.Click += CommunicationChannelQueryToolStripMenuItem_Click;
                    _CommunicationChannelQueryToolStripMenuItem.MouseMove += CommunicationChannelQueryToolStripMenuItem_MouseMove;
                }
            }
        }

        /// <summary>
        /// Differs only in letter case from FieldtypeChartToolStripMenuItem1 and has its own
        /// handler, FieldtypechartToolStripMenuItem_Click.
        /// </summary>
        internal virtual System.Windows.Forms.ToolStripMenuItem FieldtypechartToolStripMenuItem
        {
            get
            {
                return _FieldtypechartToolStripMenuItem;
            }

            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                if (_FieldtypechartToolStripMenuItem != null)
                {
                    _FieldtypechartToolStripMenuItem.Click -= FieldtypechartToolStripMenuItem_Click;
                }
                _FieldtypechartToolStripMenuItem = value;
                if (_FieldtypechartToolStripMenuItem != null)
                {
                    _FieldtypechartToolStripMenuItem.Click += FieldtypechartToolStripMenuItem_Click;
                }
            }
        }

        /// <summary>
        /// The dialog is stored without any event wiring; callers read it through the getter and
        /// show it themselves.
        /// </summary>
        internal virtual System.Windows.Forms.OpenFileDialog OpenFileDialog1
        {
            get
            {
                return _OpenFileDialog1;
            }

            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                _OpenFileDialog1 = value;
            }
        }
    }
}
