/*
 * Runs a Windows Forms dialog that shows two symbol libraries side by side: the CALLARO library
 * and the current project's library. Each library has a grid of groups and a drag-and-drop grid of
 * symbols. Each control property stores its control and, when the control is replaced, moves the
 * form's event handlers from the old control to the new one. On load, the form translates its
 * texts, restores its saved layout, reads group colours, group names, the symbols of group 0 and
 * group status for both libraries, and then fills the project list. The `_selectionMode` flag
 * changes the title, the OK button and the saved-layout key, and also triggers selection of the
 * current symbol. Closing the form closes the symbol preview window and saves the layout under the
 * same key that loading used.
 */
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Drawing.Printing;
using System.IO;
using System.Runtime.CompilerServices;
using System.Text;
using System.Windows.Forms;

namespace ValvoTra
{
    public partial class frmSymbolManager : Form
    {
        /// <summary>
        /// Holds the outer split container. Panel1 is the pane that `btnCALLAROSymbols_Click`
        /// collapses and expands, and that method records the collapse state in a flag that depends
        /// on the mode.
        /// </summary>
        internal virtual SplitContainer splitContainer
        {
            get
            {
                return _splitContainer;
            }

            // Synchronized makes the setter lock on the form instance, so two assignments cannot
            // interleave. The getter takes no lock.
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _splitContainer = value;
            }
        }

        /// <summary>
        /// Holds the group box around the project library. Load appends the project name in
        /// brackets to its translated caption.
        /// </summary>
        internal virtual GroupBox grpProjectSymbols
        {
            get
            {
                return _grpProjectSymbols;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _grpProjectSymbols = value;
            }
        }

        /// <summary>
        /// Both group grids receive the same five handlers. This is how the CALLARO and project
        /// group lists share painting, edit handling, focus tracking and group switching. Any
        /// handler that must act on one grid only has to tell the grids apart by its sender.
        /// </summary>
        internal virtual DataGridView dgvCALLAROGroups
        {
            get
            {
                return _dgvCALLAROGroups;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                // These delegates are created fresh on every call. Removing them still works,
                // because delegates compare equal when they point to the same method on the same
                // instance.
                DataGridViewCellPaintingEventHandler CellPaintingEventHandler = dgvGroups_CellPainting;
                DataGridViewCellEventHandler CellEndEditEventHandler = dgvGroups_CellEndEdit;
                // Losing focus and gaining focus both call `dgv_FocusChanged`, so that one handler
                // sees every focus transition in either direction.
                EventHandler LostFocusEventHandler = dgv_FocusChanged;
                EventHandler GotFocusEventHandler = dgv_FocusChanged;
                EventHandler CurrentCellChangedEventHandler = groupChanged;
                // On the first assignment there is no old grid to detach from. Assigning null
                // detaches the old grid and leaves no grid attached.
                if (_dgvCALLAROGroups is not null)
                {
                    _dgvCALLAROGroups.CellPainting -= CellPaintingEventHandler;
                    _dgvCALLAROGroups.CellEndEdit -= CellEndEditEventHandler;
                    _dgvCALLAROGroups.LostFocus -= LostFocusEventHandler;
                    _dgvCALLAROGroups.GotFocus -= GotFocusEventHandler;
                    _dgvCALLAROGroups.CurrentCellChanged -= CurrentCellChangedEventHandler;
                }

                // The field is replaced between the detach and the attach, so the old grid stops
                // raising events into this form before the new grid starts.
                _dgvCALLAROGroups = value;
                if (_dgvCALLAROGroups is not null)
                {
                    _dgvCALLAROGroups.CellPainting += CellPaintingEventHandler;
                    _dgvCALLAROGroups.CellEndEdit += CellEndEditEventHandler;
                    _dgvCALLAROGroups.LostFocus += LostFocusEventHandler;
                    _dgvCALLAROGroups.GotFocus += GotFocusEventHandler;
                    _dgvCALLAROGroups.CurrentCellChanged += CurrentCellChangedEventHandler;
                }
            }
        }

        /// <summary>
        /// This mirrors `dgvCALLAROGroups`, with the same handler set. A change to one setter
        /// should normally be copied to the other, so the two group lists keep behaving alike.
        /// </summary>
        internal virtual DataGridView dgvProjectGroups
        {
            get
            {
                return _dgvProjectGroups;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                DataGridViewCellPaintingEventHandler CellPaintingEventHandler = dgvGroups_CellPainting;
                DataGridViewCellEventHandler CellEndEditEventHandler = dgvGroups_CellEndEdit;
                EventHandler LostFocusEventHandler = dgv_FocusChanged;
                EventHandler GotFocusEventHandler = dgv_FocusChanged;
                EventHandler CurrentCellChangedEventHandler = groupChanged;
                if (_dgvProjectGroups is not null)
                {
                    _dgvProjectGroups.CellPainting -= CellPaintingEventHandler;
                    _dgvProjectGroups.CellEndEdit -= CellEndEditEventHandler;
                    _dgvProjectGroups.LostFocus -= LostFocusEventHandler;
                    _dgvProjectGroups.GotFocus -= GotFocusEventHandler;
                    _dgvProjectGroups.CurrentCellChanged -= CurrentCellChangedEventHandler;
                }

                _dgvProjectGroups = value;
                if (_dgvProjectGroups is not null)
                {
                    _dgvProjectGroups.CellPainting += CellPaintingEventHandler;
                    _dgvProjectGroups.CellEndEdit += CellEndEditEventHandler;
                    _dgvProjectGroups.LostFocus += LostFocusEventHandler;
                    _dgvProjectGroups.GotFocus += GotFocusEventHandler;
                    _dgvProjectGroups.CurrentCellChanged += CurrentCellChangedEventHandler;
                }
            }
        }

        /// <summary>
        /// Holds the OK button. Load decides its caption: in selection mode it becomes a "no
        /// symbol" button with an icon, and otherwise it keeps its translated designer caption.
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
                EventHandler ClickEventHandler = btnOK_Click;
                if (_btnOK is not null)
                {
                    _btnOK.Click -= ClickEventHandler;
                }

                _btnOK = value;
                if (_btnOK is not null)
                {
                    _btnOK.Click += ClickEventHandler;
                }
            }
        }

        /// <summary>
        /// Holds the trash panel, which acts as a drop target. DragEnter decides whether a drag
        /// over it is accepted, and DragDrop handles what is dropped.
        /// </summary>
        internal virtual Panel pnlTrash
        {
            get
            {
                return _pnlTrash;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                DragEventHandler DragEnterEventHandler = pnlTrash_DragEnter;
                DragEventHandler DragDropEventHandler = pnlTrash_DragDrop;
                if (_pnlTrash is not null)
                {
                    _pnlTrash.DragEnter -= DragEnterEventHandler;
                    _pnlTrash.DragDrop -= DragDropEventHandler;
                }

                _pnlTrash = value;
                if (_pnlTrash is not null)
                {
                    _pnlTrash.DragEnter += DragEnterEventHandler;
                    _pnlTrash.DragDrop += DragDropEventHandler;
                }
            }
        }

        /// <summary>
        /// Holds a split container. Assigning it only stores the value, with no events to rewire,
        /// as with the other layout containers below.
        /// </summary>
        internal virtual SplitContainer splitCALLAROSymbols
        {
            get
            {
                return _splitCALLAROSymbols;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _splitCALLAROSymbols = value;
            }
        }

        internal virtual SplitContainer splitProjectSymbols
        {
            get
            {
                return _splitProjectSymbols;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _splitProjectSymbols = value;
            }
        }

        /// <summary>
        /// Holds the button that collapses or expands the CALLARO pane. Its arrow text is set in
        /// `btnCALLAROSymbols_Click`.
        /// </summary>
        internal virtual Button btnCALLAROSymbols
        {
            get
            {
                return _btnCALLAROSymbols;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler ClickEventHandler = btnCALLAROSymbols_Click;
                if (_btnCALLAROSymbols is not null)
                {
                    _btnCALLAROSymbols.Click -= ClickEventHandler;
                }

                _btnCALLAROSymbols = value;
                if (_btnCALLAROSymbols is not null)
                {
                    _btnCALLAROSymbols.Click += ClickEventHandler;
                }
            }
        }

        /// <summary>
        /// Opening uses a cancellable event handler, so `conMenu_Opening` can stop the menu from
        /// appearing by setting `Cancel` on its arguments.
        /// </summary>
        internal virtual ContextMenuStrip conMenu
        {
            get
            {
                return _conMenu;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                CancelEventHandler opening = conMenu_Opening;
                if (_conMenu is not null)
                {
                    _conMenu.Opening -= opening;
                }

                _conMenu = value;
                if (_conMenu is not null)
                {
                    _conMenu.Opening += opening;
                }
            }
        }

        /// <summary>
        /// Copy, Cut, Paste, Color, Delete, Edit and Edit-with-default-app are all routed to the
        /// single `conMenuItem_Click`. That handler has to work out the chosen command from its
        /// sender.
        /// </summary>
        internal virtual ToolStripMenuItem conCopy
        {
            get
            {
                return _conCopy;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler eventHandler = conMenuItem_Click;
                if (_conCopy is not null)
                {
                    _conCopy.Click -= eventHandler;
                }

                _conCopy = value;
                if (_conCopy is not null)
                {
                    _conCopy.Click += eventHandler;
                }
            }
        }

        internal virtual ToolStripMenuItem conCut
        {
            get
            {
                return _conCut;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler eventHandler = conMenuItem_Click;
                if (_conCut is not null)
                {
                    _conCut.Click -= eventHandler;
                }

                _conCut = value;
                if (_conCut is not null)
                {
                    _conCut.Click += eventHandler;
                }
            }
        }

        internal virtual ToolStripMenuItem conPaste
        {
            get
            {
                return _conPaste;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler eventHandler = conMenuItem_Click;
                if (_conPaste is not null)
                {
                    _conPaste.Click -= eventHandler;
                }

                _conPaste = value;
                if (_conPaste is not null)
                {
                    _conPaste.Click += eventHandler;
                }
            }
        }

        /// <summary>
        /// Separators raise no events the form uses, so this setter only stores the value. Load's
        /// translation loop also skips separators, because they are not menu items.
        /// </summary>
        internal virtual ToolStripSeparator ToolStripSeparator1
        {
            get
            {
                return _ToolStripSeparator1;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _ToolStripSeparator1 = value;
            }
        }

        internal virtual ToolStripMenuItem conColor
        {
            get
            {
                return _conColor;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler eventHandler = conMenuItem_Click;
                if (_conColor is not null)
                {
                    _conColor.Click -= eventHandler;
                }

                _conColor = value;
                if (_conColor is not null)
                {
                    _conColor.Click += eventHandler;
                }
            }
        }

        internal virtual ToolStripMenuItem conDelete
        {
            get
            {
                return _conDelete;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler eventHandler = conMenuItem_Click;
                if (_conDelete is not null)
                {
                    _conDelete.Click -= eventHandler;
                }

                _conDelete = value;
                if (_conDelete is not null)
                {
                    _conDelete.Click += eventHandler;
                }
            }
        }

        internal virtual ToolStripMenuItem conEdit
        {
            get
            {
                return _conEdit;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler eventHandler = conMenuItem_Click;
                if (_conEdit is not null)
                {
                    _conEdit.Click -= eventHandler;
                }

                _conEdit = value;
                if (_conEdit is not null)
                {
                    _conEdit.Click += eventHandler;
                }
            }
        }

        internal virtual ToolStripMenuItem conEditDefaultApp
        {
            get
            {
                return _conEditDefaultApp;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler eventHandler = conMenuItem_Click;
                if (_conEditDefaultApp is not null)
                {
                    _conEditDefaultApp.Click -= eventHandler;
                }

                _conEditDefaultApp = value;
                if (_conEditDefaultApp is not null)
                {
                    _conEditDefaultApp.Click += eventHandler;
                }
            }
        }

        internal virtual ToolStripSeparator ToolStripSeparator2
        {
            get
            {
                return _ToolStripSeparator2;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _ToolStripSeparator2 = value;
            }
        }

        /// <summary>
        /// Holds the project selector. A change of selection, by the user or by code, runs
        /// `cmbProjects_SelectedIndexChanged`.
        /// </summary>
        internal virtual ComboBox cmbProjects
        {
            get
            {
                return _cmbProjects;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler eventHandler = cmbProjects_SelectedIndexChanged;
                if (_cmbProjects is not null)
                {
                    _cmbProjects.SelectedIndexChanged -= eventHandler;
                }

                _cmbProjects = value;
                if (_cmbProjects is not null)
                {
                    _cmbProjects.SelectedIndexChanged += eventHandler;
                }
            }
        }

        /// <summary>
        /// Load explicitly enables this button and `btnProjectDown` at its very end, after both
        /// libraries have been filled.
        /// </summary>
        internal virtual Button btnCALLARODown
        {
            get
            {
                return _btnCALLARODown;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                // All four up and down buttons, for both libraries, are wired to btnCALLAROUp_Click.
                EventHandler eventHandler = btnCALLAROUp_Click;
                if (_btnCALLARODown is not null)
                {
                    _btnCALLARODown.Click -= eventHandler;
                }

                _btnCALLARODown = value;
                if (_btnCALLARODown is not null)
                {
                    _btnCALLARODown.Click += eventHandler;
                }
            }
        }

        internal virtual Button btnCALLAROUp
        {
            get
            {
                return _btnCALLAROUp;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler eventHandler = btnCALLAROUp_Click;
                if (_btnCALLAROUp is not null)
                {
                    _btnCALLAROUp.Click -= eventHandler;
                }

                _btnCALLAROUp = value;
                if (_btnCALLAROUp is not null)
                {
                    _btnCALLAROUp.Click += eventHandler;
                }
            }
        }

        internal virtual Button btnProjectDown
        {
            get
            {
                return _btnProjectDown;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler eventHandler = btnCALLAROUp_Click;
                if (_btnProjectDown is not null)
                {
                    _btnProjectDown.Click -= eventHandler;
                }

                _btnProjectDown = value;
                if (_btnProjectDown is not null)
                {
                    _btnProjectDown.Click += eventHandler;
                }
            }
        }

        /// <summary>
        /// Holds the project library's Up button, wired to the same shared handler as the other
        /// three up and down buttons.
        /// </summary>
        internal virtual Button btnProjectUp
        {
            get
            {
                return _btnProjectUp;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler eventHandler = btnCALLAROUp_Click;
                if (_btnProjectUp is not null)
                {
                    _btnProjectUp.Click -= eventHandler;
                }

                _btnProjectUp = value;
                if (_btnProjectUp is not null)
                {
                    _btnProjectUp.Click += eventHandler;
                }
            }
        }

        internal virtual SplitContainer spltCALLARO
        {
            get
            {
                return _spltCALLARO;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _spltCALLARO = value;
            }
        }

        internal virtual SplitContainer spltProject
        {
            get
            {
                return _spltProject;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _spltProject = value;
            }
        }

        /// <summary>
        /// Holds the print document. Each page that is printed raises PrintPage and runs
        /// `Document_PrintPage`.
        /// </summary>
        internal virtual PrintDocument Document
        {
            get
            {
                return _Document;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                PrintPageEventHandler eventHandler = Document_PrintPage;
                if (_Document is not null)
                {
                    _Document.PrintPage -= eventHandler;
                }

                _Document = value;
                if (_Document is not null)
                {
                    _Document.PrintPage += eventHandler;
                }
            }
        }

        /// <summary>
        /// Holds the print menu item. Its click runs `BtnPrintToolStripMenuItem_Click`, which is
        /// separate from the shared context-menu handler.
        /// </summary>
        internal virtual ToolStripMenuItem BtnPrintToolStripMenuItem
        {
            get
            {
                return _BtnPrintToolStripMenuItem;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler eventHandler = BtnPrintToolStripMenuItem_Click;
                if (_BtnPrintToolStripMenuItem is not null)
                {
                    _BtnPrintToolStripMenuItem.Click -= eventHandler;
                }

                _BtnPrintToolStripMenuItem = value;
                if (_BtnPrintToolStripMenuItem is not null)
                {
                    _BtnPrintToolStripMenuItem.Click += eventHandler;
                }
            }
        }

        /// <summary>
        /// Assigning this item only stores it; unlike the neighbouring menu items, no click handler
        /// is attached to it here.
        /// </summary>
        internal virtual ToolStripMenuItem FrmSymbolsCheckSymbolsToolStripMenuItem
        {
            get
            {
                return _FrmSymbolsCheckSymbolsToolStripMenuItem;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _FrmSymbolsCheckSymbolsToolStripMenuItem = value;
            }
        }

        /// <summary>
        /// Holds a menu item whose click runs `InOrignalgrößeAnzeigenToolStripMenuItem_Click`. It
        /// is not part of the shared `conMenuItem_Click` group.
        /// </summary>
        internal virtual ToolStripMenuItem InOrignalgrößeAnzeigenToolStripMenuItem
        {
            get
            {
                return _InOrignalgrößeAnzeigenToolStripMenuItem;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler eventHandler = InOrignalgrößeAnzeigenToolStripMenuItem_Click;
                if (_InOrignalgrößeAnzeigenToolStripMenuItem is not null)
                {
                    _InOrignalgrößeAnzeigenToolStripMenuItem.Click -= eventHandler;
                }

                _InOrignalgrößeAnzeigenToolStripMenuItem = value;
                if (_InOrignalgrößeAnzeigenToolStripMenuItem is not null)
                {
                    _InOrignalgrößeAnzeigenToolStripMenuItem.Click += eventHandler;
                }
            }
        }

        internal virtual Label LblProject
        {
            get
            {
                return _LblProject;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _LblProject = value;
            }
        }

        internal virtual Panel Panel1
        {
            get
            {
                return _Panel1;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _Panel1 = value;
            }
        }

        /// <summary>
        /// Holds a directory entry. Assigning it only stores the value; this form attaches no
        /// events to it.
        /// </summary>
        internal virtual System.DirectoryServices.DirectoryEntry DirectoryEntry1
        {
            get
            {
                return _DirectoryEntry1;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _DirectoryEntry1 = value;
            }
        }

        internal virtual System.DirectoryServices.DirectoryEntry DirectoryEntry2
        {
            get
            {
                return _DirectoryEntry2;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _DirectoryEntry2 = value;
            }
        }

        /// <summary>
        /// Holds a button whose click runs `BtnSymbolOrdner_Click_1`.
        /// </summary>
        internal virtual Button BtnSymbolOrdner
        {
            get
            {
                return _BtnSymbolOrdner;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler eventHandler = BtnSymbolOrdner_Click_1;
                if (_BtnSymbolOrdner is not null)
                {
                    _BtnSymbolOrdner.Click -= eventHandler;
                }

                _BtnSymbolOrdner = value;
                if (_BtnSymbolOrdner is not null)
                {
                    _BtnSymbolOrdner.Click += eventHandler;
                }
            }
        }

        /// <summary>
        /// Holds a private drag-and-drop grid. Assigning it only stores the value and attaches no
        /// handlers.
        /// </summary>
        private DragDropDataGridView MySymbolExplorer
        {
            get
            {
                return _MySymbolExplorer;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _MySymbolExplorer = value;
            }
        }

        /// <summary>
        /// Holds the project symbol grid, a `DragDropDataGridView`. Besides the standard grid,
        /// mouse and drag events, it raises its own `DragDropEnded` event, which the form handles
        /// to finish a move or copy.
        /// </summary>
        private DragDropDataGridView dgvProjectSymbols
        {
            get
            {
                return _dgvProjectSymbols;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                DataGridViewCellMouseEventHandler CellMouseDoubleClickEventHandler = CellMouseDoubleClick;
                EventHandler LostFocusEventHandler = dgv_FocusChanged;
                EventHandler GotFocusEventHandler = dgv_FocusChanged;
                EventHandler SizeChangedEventHandler = dgv_SizeChanged;
                DragEventHandler DragOverEventHandler = dgvProjectSymbols_DragOver;
                EventHandler DragLeaveEventHandler = dgvProjectSymbols_DragLeave;
                DragEventHandler DragEnterEventHandler = dgvProjectSymbols_DragEnter;
                KeyEventHandler KeyUpEventHandler = dgvProjectSymbols_KeyUp;
                DataGridViewCellMouseEventHandler CellMouseClickEventHandler = dgvProjectSymbols_CellMouseClick;
                // `DragDropEndedEventHandler` is a delegate type declared inside
                // `DragDropDataGridView`, so its signature comes from that class and not from
                // Windows Forms.
                DragDropDataGridView.DragDropEndedEventHandler DragDropEndedEventHandler = dgvProjectSymbols_DragDropEnded;
                DragEventHandler DragDropEventHandler = dgvProjectSymbols_DragDrop;
                if (_dgvProjectSymbols is not null)
                {
                    _dgvProjectSymbols.CellMouseDoubleClick -= CellMouseDoubleClickEventHandler;
                    _dgvProjectSymbols.LostFocus -= LostFocusEventHandler;
                    _dgvProjectSymbols.GotFocus -= GotFocusEventHandler;
                    _dgvProjectSymbols.SizeChanged -= SizeChangedEventHandler;
                    _dgvProjectSymbols.DragOver -= DragOverEventHandler;
                    _dgvProjectSymbols.DragLeave -= DragLeaveEventHandler;
                    _dgvProjectSymbols.DragEnter -= DragEnterEventHandler;
                    _dgvProjectSymbols.KeyUp -= KeyUpEventHandler;
                    _dgvProjectSymbols.CellMouseClick -= CellMouseClickEventHandler;
                    _dgvProjectSymbols.DragDropEnded -= DragDropEndedEventHandler;
                    _dgvProjectSymbols.DragDrop -= DragDropEventHandler;
                }

                _dgvProjectSymbols = value;
                if (_dgvProjectSymbols is not null)
                {
                    _dgvProjectSymbols.CellMouseDoubleClick += CellMouseDoubleClickEventHandler;
                    _dgvProjectSymbols.LostFocus += LostFocusEventHandler;
                    _dgvProjectSymbols.GotFocus += GotFocusEventHandler;
                    _dgvProjectSymbols.SizeChanged += SizeChangedEventHandler;
                    _dgvProjectSymbols.DragOver += DragOverEventHandler;
                    _dgvProjectSymbols.DragLeave += DragLeaveEventHandler;
                    _dgvProjectSymbols.DragEnter += DragEnterEventHandler;
                    _dgvProjectSymbols.KeyUp += KeyUpEventHandler;
                    _dgvProjectSymbols.CellMouseClick += CellMouseClickEventHandler;
                    _dgvProjectSymbols.DragDropEnded += DragDropEndedEventHandler;
                    _dgvProjectSymbols.DragDrop += DragDropEventHandler;
                }
            }
        }

        /// <summary>
        /// Holds the CALLARO symbol grid. It reuses the project grid's drag, drop, double-click,
        /// focus and size handlers, so drags behave the same in both libraries. Only its KeyUp and
        /// CellMouseClick handlers are its own, and it alone also listens to CellStateChanged.
        /// </summary>
        private DragDropDataGridView dgvCALLAROSymbols
        {
            get
            {
                return _dgvCALLAROSymbols;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                DataGridViewCellMouseEventHandler CellMouseDoubleClickEventHandler = CellMouseDoubleClick;
                EventHandler LostFocusEventHandler = dgv_FocusChanged;
                EventHandler GotFocusEventHandler = dgv_FocusChanged;
                EventHandler SizeChangedEventHandler = dgv_SizeChanged;
                DragEventHandler DragOverEventHandler = dgvProjectSymbols_DragOver;
                EventHandler DragLeaveEventHandler = dgvProjectSymbols_DragLeave;
                KeyEventHandler KeyUpEventHandler = dgvCALLAROSymbols_KeyUp;
                DragEventHandler DragEnterEventHandler = dgvProjectSymbols_DragEnter;
                DragDropDataGridView.DragDropEndedEventHandler DragDropEndedEventHandler = dgvProjectSymbols_DragDropEnded;
                DataGridViewCellMouseEventHandler CellMouseClickEventHandler = dgvCALLAROSymbols_CellMouseClick;
                DragEventHandler DragDropEventHandler = dgvProjectSymbols_DragDrop;
                // Only the CALLARO symbol grid subscribes to cell state changes. The project
                // symbol grid has no counterpart in its setter.
                DataGridViewCellStateChangedEventHandler CellStateChangedEventHandler = dgvCALLAROSymbols_CellStateChanged;
                if (_dgvCALLAROSymbols is not null)
                {
                    _dgvCALLAROSymbols.CellMouseDoubleClick -= CellMouseDoubleClickEventHandler;
                    _dgvCALLAROSymbols.LostFocus -= LostFocusEventHandler;
                    _dgvCALLAROSymbols.GotFocus -= GotFocusEventHandler;
                    _dgvCALLAROSymbols.SizeChanged -= SizeChangedEventHandler;
                    _dgvCALLAROSymbols.DragOver -= DragOverEventHandler;
                    _dgvCALLAROSymbols.DragLeave -= DragLeaveEventHandler;
                    _dgvCALLAROSymbols.KeyUp -= KeyUpEventHandler;
                    _dgvCALLAROSymbols.DragEnter -= DragEnterEventHandler;
                    _dgvCALLAROSymbols.DragDropEnded -= DragDropEndedEventHandler;
                    _dgvCALLAROSymbols.CellMouseClick -= CellMouseClickEventHandler;
                    _dgvCALLAROSymbols.DragDrop -= DragDropEventHandler;
                    _dgvCALLAROSymbols.CellStateChanged -= CellStateChangedEventHandler;
                }

                _dgvCALLAROSymbols = value;
                if (_dgvCALLAROSymbols is not null)
                {
                    _dgvCALLAROSymbols.CellMouseDoubleClick += CellMouseDoubleClickEventHandler;
                    _dgvCALLAROSymbols.LostFocus += LostFocusEventHandler;
                    _dgvCALLAROSymbols.GotFocus += GotFocusEventHandler;
                    _dgvCALLAROSymbols.SizeChanged += SizeChangedEventHandler;
                    _dgvCALLAROSymbols.DragOver += DragOverEventHandler;
                    _dgvCALLAROSymbols.DragLeave += DragLeaveEventHandler;
                    _dgvCALLAROSymbols.KeyUp += KeyUpEventHandler;
                    _dgvCALLAROSymbols.DragEnter += DragEnterEventHandler;
                    _dgvCALLAROSymbols.DragDropEnded += DragDropEndedEventHandler;
                    _dgvCALLAROSymbols.CellMouseClick += CellMouseClickEventHandler;
                    _dgvCALLAROSymbols.DragDrop += DragDropEventHandler;
                    _dgvCALLAROSymbols.CellStateChanged += CellStateChangedEventHandler;
                }
            }
        }

        /// <summary>
        /// Read-only to callers. Nothing in the code shown assigns `_selectedsymbol`, so its value
        /// comes from whatever other members of the class set it.
        /// </summary>
        public Point selectedsymbol
        {
            get
            {
                return _selectedsymbol;
            }
        }

        /// <summary>
        /// Saves the layout under the key "selectionMode" in selection mode and under a null key
        /// otherwise. This is the same key `frmSymbolManager_Load` passes to `LoadFormState`, so
        /// the two modes keep separate saved layouts.
        /// </summary>
        private void frmSymbolManager_FormClosing(object sender, FormClosingEventArgs e)
        {
            // The preview window is obtained through `getInstance` and closed whenever this form
            // closes, so the preview does not outlive the manager.
            var oSymbolPreview = frmSymbolPreview.getInstance();
            oSymbolPreview.Close();
            string arg0 = null;
            if (_selectionMode)
                arg0 = "selectionMode";
            GlobalFile.SaveFormState(this, arg0);
            arg0 = null;
        }

        /// <summary>
        /// Opens help for this form by passing the form and the fixed id 4000 to
        /// `GlobalFile.CallHelp`.
        /// </summary>
        private void frmSymbolManager_HelpRequested(object sender, HelpEventArgs hlpevent)
        {
            GlobalFile.CallHelp(this, 4000);
        }

        /// <summary>
        /// Character code 27 closes the form. A form's KeyPress fires for keys typed into a child
        /// control only when the form's `KeyPreview` is set.
        /// </summary>
        private void frmSymbolManager_KeyPress(object sender, KeyPressEventArgs e)
        {
            if ((int)e.KeyChar == 27)
                // ESC
                Close();
        }

        /// <summary>
        /// Toggles the CALLARO pane and remembers the new state in one of two properties. Selection
        /// mode and normal mode therefore each keep their own collapsed setting.
        /// </summary>
        private void btnCALLAROSymbols_Click(object sender, EventArgs e)
        {
            splitContainer.Panel1Collapsed = !splitContainer.Panel1Collapsed;
            // The flag written here depends on `_selectionMode`. Collapsing the pane while picking
            // a symbol does not change the normal-mode setting, and the other way round.
            if (_selectionMode)
            {
                CALLAROSymbolsCollapsedSelection = splitContainer.Panel1Collapsed;
            }
            else
            {
                CALLAROSymbolsCollapsed = splitContainer.Panel1Collapsed;
            }

            // The arrows point the way the pane will move on the next click: ">>>" when it is
            // collapsed and can be opened, "<<<" when it is open and can be closed.
            if (splitContainer.Panel1Collapsed)
            {
                btnCALLAROSymbols.Text = ">>>";
            }
            else
            {
                btnCALLAROSymbols.Text = @"<<<";
            }
        }

        /// <summary>
        /// Builds the whole dialog. Steps: translate the captions, restore the layout, make sure
        /// the symbol folder exists, load both libraries, repaint the group grids, optionally
        /// select the current symbol, and finally fill the project list.
        /// </summary>
        private void frmSymbolManager_Load(object sender, EventArgs e)
        {
            // `Controls` lists only the form's direct children. Nested controls such as
            // `LblProject`, the group boxes and the menu items are therefore translated separately
            // below.
            foreach (Control c in Controls)
                c.Text = GlobalFile.Language.GetString(c.Text);
            LblProject.Text = GlobalFile.Language.GetString(LblProject.Text);
            string arg0 = null;
            // The saved-layout key is chosen in the same way as in `frmSymbolManager_FormClosing`,
            // so the layout saved there is the one restored here.
            if (_selectionMode)
                arg0 = "selectionMode";
            GlobalFile.LoadFormState(this, arg0);
            arg0 = null;
            if (_selectionMode)
            {
                // In selection mode the title is a translated fixed key followed by the project
                // name in brackets. Otherwise the designer title is translated as it stands.
                Text = GlobalFile.Language.GetString("*frmSymbolManager_symbolSelection") + " [" + GlobalFile.glbProject.Projectname + "]";
            }
            else
            {
                Text = GlobalFile.Language.GetString(Text);
            }

            // Only menu items are translated. Separators and other strip items keep their text.
            foreach (ToolStripItem t in conMenu.Items)
            {
                if (t is ToolStripMenuItem)
                {
                    t.Text = GlobalFile.Language.GetString(t.Text);
                }
            }

            grpCALLAROSymbols.Text = GlobalFile.Language.GetString(grpCALLAROSymbols.Text);
            // The designer caption is translated first and the project name is appended
            // afterwards, so the translation lookup uses the untranslated caption and not the
            // combined text.
            grpProjectSymbols.Text = GlobalFile.Language.GetString(grpProjectSymbols.Text) + " [" + GlobalFile.glbProject.Projectname + "]";
            // In selection mode OK becomes a "no symbol" choice with an image centred before the
            // text. In normal mode only its caption is translated.
            if (_selectionMode)
            {
                btnOK.Text = GlobalFile.Language.GetString("*frmSymbols_NoSymbol");
                btnOK.Image = My.Resources.Resources._16x16_Kein_Symbol;
                btnOK.TextImageRelation = TextImageRelation.ImageBeforeText;
                btnOK.TextAlign = ContentAlignment.MiddleCenter;
                btnOK.ImageAlign = ContentAlignment.MiddleCenter;
            }
            else
            {
                btnOK.Text = GlobalFile.Language.GetString(btnOK.Text);
            }

            // The symbol folder is created if it does not exist. If creation fails, the error is
            // logged and loading carries on.
            if (!Directory.Exists(GlobalFile.SymbolPath))
            {
                try
                {
                    Directory.CreateDirectory(GlobalFile.SymbolPath);
                }
                catch (Exception ex)
                {
                    // `SetProjectError` and `ClearProjectError` fill and then reset the Visual
                    // Basic `Err` state around the logging call.
                    ProjectData.SetProjectError(ex);
                    var ProjectError = ex;
                    GlobalFile.WriteToErrorLog(ProjectError.ToString());
                    ProjectData.ClearProjectError();
                }
            }

            // Group colours are read for each library from its own symbol path before any grid is
            // filled. The colours are kept in the two fields, one per library.
            _callaroGroupColors = LoadGroupColors(_callaroSymbolPath);
            _projectGroupColors = LoadGroupColors(_projectSymbolPath);
            // The cell size is set before the symbols are loaded, so the grid already has its
            // final layout when rows are added.
            setCellSize(dgvProjectSymbols);
            loadGroupNames(_projectSymbolPath, _dtProjectGroups, false);
            // Both libraries start on group 0. The project library passes true as the last
            // argument and the CALLARO library passes false.
            loadSymbols(0, _projectSymbolPath, _dtProjectSymbols, true);
            // A new list is built on every load, replacing any earlier one, and holds the 100
            // group numbers 0 to 99.
            _usedGroups = new List<int>();
            int i = 0;
            // The body runs with i = 0 and the loop stops after adding 99, when i becomes 100.
            // This gives 100 entries in ascending order.
            do
            {
                _usedGroups.Add(i);
                i += 1;
            }
            while (i <= 99);
            setCellSize(dgvCALLAROSymbols);
            loadGroupNames(_callaroSymbolPath, _dtCALLAROGroups, false);
            loadSymbols(0, _callaroSymbolPath, _dtCALLAROSymbols, false);
            // Group status is read only after names and symbols have been loaded, once for each
            // symbol path.
            _callaroGroupStatus = getGroupStatus(_callaroSymbolPath);
            _projectGroupStatus = getGroupStatus(_projectSymbolPath);
            // Invalidating the group grids makes them repaint. Repainting raises CellPainting
            // again, so the newly loaded colours and status are drawn.
            dgvCALLAROGroups.Invalidate();
            dgvProjectGroups.Invalidate();
            if (_selectionMode)
            {
                // The current symbol is selected only after both libraries have their symbols, so
                // there are rows to select.
                SelectCurrentSymbol();
            }

            btnCALLARODown.Enabled = true;
            btnProjectDown.Enabled = true;
            // Projects are loaded last. If filling `cmbProjects` changes its selected index,
            // `cmbProjects_SelectedIndexChanged` runs at that point, when the rest of the form is
            // already set up.
            loadProjects();
        }
    }
}
