using System;
using System.Diagnostics;
using System.Runtime.CompilerServices;
using System.Windows.Forms;

namespace ValvoTra
{
    public partial class frmMain : Form
    {
        internal virtual ToolStripMenuItem ContainerCopyToolStripMenuItem
        {
            [global::System.Diagnostics.DebuggerNonUserCode()]
            get
            {
                return _ContainerCopyToolStripMenuItem;
            }

            [global::System.Diagnostics.DebuggerNonUserCode()]
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                var withEventsField_ContainerCopyToolStripMenuItem_MouseMove = new MouseEventHandler(ContainerCopyToolStripMenuItem_MouseMove);
                var withEventsField_ContainerCopyToolStripMenuItem_Click = new EventHandler(ContainerCopyToolStripMenuItem_Click);
                if (_ContainerCopyToolStripMenuItem != null)
                {
                    _ContainerCopyToolStripMenuItem.MouseMove -= withEventsField_ContainerCopyToolStripMenuItem_MouseMove;
                    _ContainerCopyToolStripMenuItem.Click -= withEventsField_ContainerCopyToolStripMenuItem_Click;
                }

                _ContainerCopyToolStripMenuItem = value;
                if (_ContainerCopyToolStripMenuItem != null)
                {
                    _ContainerCopyToolStripMenuItem.MouseMove += withEventsField_ContainerCopyToolStripMenuItem_MouseMove;
                    _ContainerCopyToolStripMenuItem.Click += withEventsField_ContainerCopyToolStripMenuItem_Click;
                }
            }
        }

        internal virtual ToolStripMenuItem ContainerDeleteToolStripMenuItem
        {
            [global::System.Diagnostics.DebuggerNonUserCode()]
            get
            {
                return _ContainerDeleteToolStripMenuItem;
            }

            [global::System.Diagnostics.DebuggerNonUserCode()]
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                var withEventsField_ContainerDeleteToolStripMenuItem_Click = new EventHandler(ContainerDeleteToolStripMenuItem_Click);
                var withEventsField_ContainerDeleteToolStripMenuItem_MouseMove = new MouseEventHandler(ContainerDeleteToolStripMenuItem_MouseMove);
                if (_ContainerDeleteToolStripMenuItem != null)
                {
                    _ContainerDeleteToolStripMenuItem.Click -= withEventsField_ContainerDeleteToolStripMenuItem_Click;
                    _ContainerDeleteToolStripMenuItem.MouseMove -= withEventsField_ContainerDeleteToolStripMenuItem_MouseMove;
                }

                _ContainerDeleteToolStripMenuItem = value;
                if (_ContainerDeleteToolStripMenuItem != null)
                {
                    _ContainerDeleteToolStripMenuItem.Click += withEventsField_ContainerDeleteToolStripMenuItem_Click;
                    _ContainerDeleteToolStripMenuItem.MouseMove += withEventsField_ContainerDeleteToolStripMenuItem_MouseMove;
                }
            }
        }

        internal virtual ToolStripMenuItem ContainerMirrorVerticalToolStripMenuItem
        {
            [global::System.Diagnostics.DebuggerNonUserCode()]
            get
            {
                return _ContainerMirrorVerticalToolStripMenuItem;
            }

            [global::System.Diagnostics.DebuggerNonUserCode()]
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                var withEventsField_ContainerMirrorVerticalToolStripMenuItem_MouseMove = new MouseEventHandler(ContainerMirrorVerticalToolStripMenuItem_MouseMove);
                var withEventsField_ContainerMirrorVerticalToolStripMenuItem_Click = new EventHandler(ContainerMirrorVerticalToolStripMenuItem_Click);
                if (_ContainerMirrorVerticalToolStripMenuItem != null)
                {
                    _ContainerMirrorVerticalToolStripMenuItem.MouseMove -= withEventsField_ContainerMirrorVerticalToolStripMenuItem_MouseMove;
                    _ContainerMirrorVerticalToolStripMenuItem.Click -= withEventsField_ContainerMirrorVerticalToolStripMenuItem_Click;
                }

                _ContainerMirrorVerticalToolStripMenuItem = value;
                if (_ContainerMirrorVerticalToolStripMenuItem != null)
                {
                    _ContainerMirrorVerticalToolStripMenuItem.MouseMove += withEventsField_ContainerMirrorVerticalToolStripMenuItem_MouseMove;
                    _ContainerMirrorVerticalToolStripMenuItem.Click += withEventsField_ContainerMirrorVerticalToolStripMenuItem_Click;
                }
            }
        }

        internal virtual ToolStripMenuItem ContainerMirrorHorizontalToolStripMenuItem
        {
            [global::System.Diagnostics.DebuggerNonUserCode()]
            get
            {
                return _ContainerMirrorHorizontalToolStripMenuItem;
            }

            [global::System.Diagnostics.DebuggerNonUserCode()]
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                var withEventsField_ContainerMirrorHorizontalToolStripMenuItem_MouseMove = new MouseEventHandler(ContainerMirrorHorizontalToolStripMenuItem_MouseMove);
                var withEventsField_ContainerMirrorHorizontalToolStripMenuItem_Click = new EventHandler(ContainerMirrorHorizontalToolStripMenuItem_Click);
                if (_ContainerMirrorHorizontalToolStripMenuItem != null)
                {
                    _ContainerMirrorHorizontalToolStripMenuItem.MouseMove -= withEventsField_ContainerMirrorHorizontalToolStripMenuItem_MouseMove;
                    _ContainerMirrorHorizontalToolStripMenuItem.Click -= withEventsField_ContainerMirrorHorizontalToolStripMenuItem_Click;
                }

                _ContainerMirrorHorizontalToolStripMenuItem = value;
                if (_ContainerMirrorHorizontalToolStripMenuItem != null)
                {
                    _ContainerMirrorHorizontalToolStripMenuItem.MouseMove += withEventsField_ContainerMirrorHorizontalToolStripMenuItem_MouseMove;
                    _ContainerMirrorHorizontalToolStripMenuItem.Click += withEventsField_ContainerMirrorHorizontalToolStripMenuItem_Click;
                }
            }
        }

        internal virtual ToolStripMenuItem FieldGenerellToolStripMenuItem
        {
            [global::System.Diagnostics.DebuggerNonUserCode()]
            get
            {
                return _FieldGenerellToolStripMenuItem;
            }

            [global::System.Diagnostics.DebuggerNonUserCode()]
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                var withEventsField_FieldGenerellToolStripMenuItem_MouseMove = new MouseEventHandler(FieldGenerellToolStripMenuItem_MouseMove);
                var withEventsField_FieldGenerellToolStripMenuItem_DropDownOpening = new EventHandler(FieldGenerellToolStripMenuItem_DropDownOpening);
                var withEventsField_FieldGenerellToolStripMenuItem_Click = new EventHandler(FieldGenerellToolStripMenuItem_Click);
                if (_FieldGenerellToolStripMenuItem != null)
                {
                    _FieldGenerellToolStripMenuItem.MouseMove -= withEventsField_FieldGenerellToolStripMenuItem_MouseMove;
                    _FieldGenerellToolStripMenuItem.DropDownOpening -= withEventsField_FieldGenerellToolStripMenuItem_DropDownOpening;
                    _FieldGenerellToolStripMenuItem.Click -= withEventsField_FieldGenerellToolStripMenuItem_Click;
                }

                _FieldGenerellToolStripMenuItem = value;
                if (_FieldGenerellToolStripMenuItem != null)
                {
                    _FieldGenerellToolStripMenuItem.MouseMove += withEventsField_FieldGenerellToolStripMenuItem_MouseMove;
                    _FieldGenerellToolStripMenuItem.DropDownOpening += withEventsField_FieldGenerellToolStripMenuItem_DropDownOpening;
                    _FieldGenerellToolStripMenuItem.Click += withEventsField_FieldGenerellToolStripMenuItem_Click;
                }
            }
        }

        internal virtual ToolStripMenuItem FieldNewToolStripMenuItem
        {
            [global::System.Diagnostics.DebuggerNonUserCode()]
            get
            {
                return _FieldNewToolStripMenuItem;
            }

            [global::System.Diagnostics.DebuggerNonUserCode()]
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                var withEventsField_FieldNewToolStripMenuItem_MouseMove = new MouseEventHandler(FieldNewToolStripMenuItem_MouseMove);
                if (_FieldNewToolStripMenuItem != null)
                {
                    _FieldNewToolStripMenuItem.MouseMove -= withEventsField_FieldNewToolStripMenuItem_MouseMove;
                }

                _FieldNewToolStripMenuItem = value;
                if (_FieldNewToolStripMenuItem != null)
                {
                    _FieldNewToolStripMenuItem.MouseMove += withEventsField_FieldNewToolStripMenuItem_MouseMove;
                }
            }
        }

        internal virtual ToolStripMenuItem FieldCutToolStripMenuItem
        {
            [global::System.Diagnostics.DebuggerNonUserCode()]
            get
            {
                return _FieldCutToolStripMenuItem;
            }

            [global::System.Diagnostics.DebuggerNonUserCode()]
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                var withEventsField_FieldCutToolStripMenuItem_MouseMove = new MouseEventHandler(FieldCutToolStripMenuItem_MouseMove);
                var withEventsField_FieldCutToolStripMenuItem_Click = new EventHandler(Feld_Cut_Click);
                if (_FieldCutToolStripMenuItem != null)
                {
                    _FieldCutToolStripMenuItem.MouseMove -= withEventsField_FieldCutToolStripMenuItem_MouseMove;
                    _FieldCutToolStripMenuItem.Click -= withEventsField_FieldCutToolStripMenuItem_Click;
                }

                _FieldCutToolStripMenuItem = value;
                if (_FieldCutToolStripMenuItem != null)
                {
                    _FieldCutToolStripMenuItem.MouseMove += withEventsField_FieldCutToolStripMenuItem_MouseMove;
                    _FieldCutToolStripMenuItem.Click += withEventsField_FieldCutToolStripMenuItem_Click;
                }
            }
        }

        internal virtual ToolStripMenuItem FieldPropertiesToolStripMenuItem
        {
            [global::System.Diagnostics.DebuggerNonUserCode()]
            get
            {
                return _FieldPropertiesToolStripMenuItem;
            }

            [global::System.Diagnostics.DebuggerNonUserCode()]
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                var withEventsField_FieldPropertiesToolStripMenuItem_MouseMove = new MouseEventHandler(FieldPropertiesToolStripMenuItem_MouseMove);
                var withEventsField_FieldPropertiesToolStripMenuItem_Click = new EventHandler(FieldPropertiesToolStripMenuItem_Click);
                if (_FieldPropertiesToolStripMenuItem != null)
                {
                    _FieldPropertiesToolStripMenuItem.MouseMove -= withEventsField_FieldPropertiesToolStripMenuItem_MouseMove;
                    _FieldPropertiesToolStripMenuItem.Click -= withEventsField_FieldPropertiesToolStripMenuItem_Click;
                }

                _FieldPropertiesToolStripMenuItem = value;
                if (_FieldPropertiesToolStripMenuItem != null)
                {
                    _FieldPropertiesToolStripMenuItem.MouseMove += withEventsField_FieldPropertiesToolStripMenuItem_MouseMove;
                    _FieldPropertiesToolStripMenuItem.Click += withEventsField_FieldPropertiesToolStripMenuItem_Click;
                }
            }
        }

        internal virtual ToolStripMenuItem FieldDeleteToolStripMenuItem
        {
            [global::System.Diagnostics.DebuggerNonUserCode()]
            get
            {
                return _FieldDeleteToolStripMenuItem;
            }

            [global::System.Diagnostics.DebuggerNonUserCode()]
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                var withEventsField_FieldDeleteToolStripMenuItem_MouseMove = new MouseEventHandler(FieldDeleteToolStripMenuItem_MouseMove);
                var withEventsField_FieldDeleteToolStripMenuItem_Click = new EventHandler(Feld_Löschen_Click);
                if (_FieldDeleteToolStripMenuItem != null)
                {
                    _FieldDeleteToolStripMenuItem.MouseMove -= withEventsField_FieldDeleteToolStripMenuItem_MouseMove;
                    _FieldDeleteToolStripMenuItem.Click -= withEventsField_FieldDeleteToolStripMenuItem_Click;
                }

                _FieldDeleteToolStripMenuItem = value;
                if (_FieldDeleteToolStripMenuItem != null)
                {
                    _FieldDeleteToolStripMenuItem.MouseMove += withEventsField_FieldDeleteToolStripMenuItem_MouseMove;
                    _FieldDeleteToolStripMenuItem.Click += withEventsField_FieldDeleteToolStripMenuItem_Click;
                }
            }
        }

        internal virtual ToolStripMenuItem FieldCopytoClipToolStripMenuItem
        {
            [global::System.Diagnostics.DebuggerNonUserCode()]
            get
            {
                return _FieldCopytoClipToolStripMenuItem;
            }

            [global::System.Diagnostics.DebuggerNonUserCode()]
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                var withEventsField_FieldCopytoClipToolStripMenuItem_MouseMove = new MouseEventHandler(FieldCopytoClipToolStripMenuItem_MouseMove);
                var withEventsField_FieldCopytoClipToolStripMenuItem_Click = new EventHandler(Feld_kopieren_Click);
                if (_FieldCopytoClipToolStripMenuItem != null)
                {
                    _FieldCopytoClipToolStripMenuItem.MouseMove -= withEventsField_FieldCopytoClipToolStripMenuItem_MouseMove;
                    _FieldCopytoClipToolStripMenuItem.Click -= withEventsField_FieldCopytoClipToolStripMenuItem_Click;
                }

                _FieldCopytoClipToolStripMenuItem = value;
                if (_FieldCopytoClipToolStripMenuItem != null)
                {
                    _FieldCopytoClipToolStripMenuItem.MouseMove += withEventsField_FieldCopytoClipToolStripMenuItem_MouseMove;
                    _FieldCopytoClipToolStripMenuItem.Click += withEventsField_FieldCopytoClipToolStripMenuItem_Click;
                }
            }
        }

        internal virtual ToolStripMenuItem FieldPastefromClipboardToolStripMenuItem
        {
            [global::System.Diagnostics.DebuggerNonUserCode()]
            get
            {
                return _FieldPastefromClipboardToolStripMenuItem;
            }

            [global::System.Diagnostics.DebuggerNonUserCode()]
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                var withEventsField_FieldPastefromClipboardToolStripMenuItem_MouseMove = new MouseEventHandler(FieldPastefromClipboardToolStripMenuItem_MouseMove);
                var withEventsField_FieldPastefromClipboardToolStripMenuItem_Click = new EventHandler(Feld_Paste_Click);
                if (_FieldPastefromClipboardToolStripMenuItem != null)
                {
                    _FieldPastefromClipboardToolStripMenuItem.MouseMove -= withEventsField_FieldPastefromClipboardToolStripMenuItem_MouseMove;
                    _FieldPastefromClipboardToolStripMenuItem.Click -= withEventsField_FieldPastefromClipboardToolStripMenuItem_Click;
                }

                _FieldPastefromClipboardToolStripMenuItem = value;
                if (_FieldPastefromClipboardToolStripMenuItem != null)
                {
                    _FieldPastefromClipboardToolStripMenuItem.MouseMove += withEventsField_FieldPastefromClipboardToolStripMenuItem_MouseMove;
                    _FieldPastefromClipboardToolStripMenuItem.Click += withEventsField_FieldPastefromClipboardToolStripMenuItem_Click;
                }
            }
        }

        internal virtual ToolStripMenuItem FieldBurnInToolStripMenuItem
        {
            [global::System.Diagnostics.DebuggerNonUserCode()]
            get
            {
                return _FieldBurnInToolStripMenuItem;
            }

            [global::System.Diagnostics.DebuggerNonUserCode()]
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                var withEventsField_FieldBurnInToolStripMenuItem_MouseMove = new MouseEventHandler(FieldBurnInToolStripMenuItem_MouseMove);
                if (_FieldBurnInToolStripMenuItem != null)
                {
                    _FieldBurnInToolStripMenuItem.MouseMove -= withEventsField_FieldBurnInToolStripMenuItem_MouseMove;
                }

                _FieldBurnInToolStripMenuItem = value;
                if (_FieldBurnInToolStripMenuItem != null)
                {
                    _FieldBurnInToolStripMenuItem.MouseMove += withEventsField_FieldBurnInToolStripMenuItem_MouseMove;
                }
            }
        }

        internal virtual ToolStripMenuItem FieldSaveasContainerToolStripMenuItem
        {
            [global::System.Diagnostics.DebuggerNonUserCode()]
            get
            {
                return _FieldSaveasContainerToolStripMenuItem;
            }

            [global::System.Diagnostics.DebuggerNonUserCode()]
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                var withEventsField_FieldSaveasContainerToolStripMenuItem_MouseMove = new MouseEventHandler(FieldSaveasContainerToolStripMenuItem_MouseMove);
                if (_FieldSaveasContainerToolStripMenuItem != null)
                {
                    _FieldSaveasContainerToolStripMenuItem.MouseMove -= withEventsField_FieldSaveasContainerToolStripMenuItem_MouseMove;
                }

                _FieldSaveasContainerToolStripMenuItem = value;
                if (_FieldSaveasContainerToolStripMenuItem != null)
                {
                    _FieldSaveasContainerToolStripMenuItem.MouseMove += withEventsField_FieldSaveasContainerToolStripMenuItem_MouseMove;
                }
            }
        }

        internal virtual ToolStripMenuItem FieldSearchToolStripMenuItem
        {
            [global::System.Diagnostics.DebuggerNonUserCode()]
            get
            {
                return _FieldSearchToolStripMenuItem;
            }

            [global::System.Diagnostics.DebuggerNonUserCode()]
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                var withEventsField_FieldSearchToolStripMenuItem_MouseMove = new MouseEventHandler(FieldSearchToolStripMenuItem_MouseMove);
                var withEventsField_FieldSearchToolStripMenuItem_Click = new EventHandler(FieldSearchToolStripMenuItem_Click);
                if (_FieldSearchToolStripMenuItem != null)
                {
                    _FieldSearchToolStripMenuItem.MouseMove -= withEventsField_FieldSearchToolStripMenuItem_MouseMove;
                    _FieldSearchToolStripMenuItem.Click -= withEventsField_FieldSearchToolStripMenuItem_Click;
                }

                _FieldSearchToolStripMenuItem = value;
                if (_FieldSearchToolStripMenuItem != null)
                {
                    _FieldSearchToolStripMenuItem.MouseMove += withEventsField_FieldSearchToolStripMenuItem_MouseMove;
                    _FieldSearchToolStripMenuItem.Click += withEventsField_FieldSearchToolStripMenuItem_Click;
                }
            }
        }

        internal virtual ToolStripMenuItem FieldCountToolStripMenuItem
        {
            [global::System.Diagnostics.DebuggerNonUserCode()]
            get
            {
                return _FieldCountToolStripMenuItem;
            }

            [global::System.Diagnostics.DebuggerNonUserCode()]
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                var withEventsField_FieldCountToolStripMenuItem_MouseMove = new MouseEventHandler(FieldCountToolStripMenuItem_MouseMove);
                var withEventsField_FieldCountToolStripMenuItem_Click = new EventHandler(FieldCountToolStripMenuItem_Click);
                if (_FieldCountToolStripMenuItem != null)
                {
                    _FieldCountToolStripMenuItem.MouseMove -= withEventsField_FieldCountToolStripMenuItem_MouseMove;
                    _FieldCountToolStripMenuItem.Click -= withEventsField_FieldCountToolStripMenuItem_Click;
                }

                _FieldCountToolStripMenuItem = value;
                if (_FieldCountToolStripMenuItem != null)
                {
                    _FieldCountToolStripMenuItem.MouseMove += withEventsField_FieldCountToolStripMenuItem_MouseMove;
                    _FieldCountToolStripMenuItem.Click += withEventsField_FieldCountToolStripMenuItem_Click;
                }
            }
        }

        internal virtual ToolStripMenuItem FieldNumberingToolStripMenuItem
        {
            [global::System.Diagnostics.DebuggerNonUserCode()]
            get
            {
                return _FieldNumberingToolStripMenuItem;
            }

            [global::System.Diagnostics.DebuggerNonUserCode()]
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                var withEventsField_FieldNumberingToolStripMenuItem_MouseMove = new MouseEventHandler(FieldNumberingToolStripMenuItem_MouseMove);
                if (_FieldNumberingToolStripMenuItem != null)
                {
                    _FieldNumberingToolStripMenuItem.MouseMove -= withEventsField_FieldNumberingToolStripMenuItem_MouseMove;
                }

                _FieldNumberingToolStripMenuItem = value;
                if (_FieldNumberingToolStripMenuItem != null)
                {
                    _FieldNumberingToolStripMenuItem.MouseMove += withEventsField_FieldNumberingToolStripMenuItem_MouseMove;
                }
            }
        }

        internal virtual ToolStripMenuItem FieldMacroLoadToolStripMenuItem
        {
            [global::System.Diagnostics.DebuggerNonUserCode()]
            get
            {
                return _FieldMacroLoadToolStripMenuItem;
            }

            [global::System.Diagnostics.DebuggerNonUserCode()]
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                var withEventsField_FieldMacroLoadToolStripMenuItem_Click = new EventHandler(FieldMacroLoadToolStripMenuItem_Click);
                var withEventsField_FieldMacroLoadToolStripMenuItem_MouseMove = new MouseEventHandler(FieldMacroLoadToolStripMenuItem_MouseMove);
                if (_FieldMacroLoadToolStripMenuItem != null)
                {
                    _FieldMacroLoadToolStripMenuItem.Click -= withEventsField_FieldMacroLoadToolStripMenuItem_Click;
                    _FieldMacroLoadToolStripMenuItem.MouseMove -= withEventsField_FieldMacroLoadToolStripMenuItem_MouseMove;
                }

                _FieldMacroLoadToolStripMenuItem = value;
                if (_FieldMacroLoadToolStripMenuItem != null)
                {
                    _FieldMacroLoadToolStripMenuItem.Click += withEventsField_FieldMacroLoadToolStripMenuItem_Click;
                    _FieldMacroLoadToolStripMenuItem.MouseMove += withEventsField_FieldMacroLoadToolStripMenuItem_MouseMove;
                }
            }
        }

        internal virtual ToolStripMenuItem FieldMacroSaveToolStripMenuItem
        {
            [global::System.Diagnostics.DebuggerNonUserCode()]
            get
            {
                return _FieldMacroSaveToolStripMenuItem;
            }

            [global::System.Diagnostics.DebuggerNonUserCode()]
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                var withEventsField_FieldMacroSaveToolStripMenuItem_MouseMove = new MouseEventHandler(FieldMacroSaveToolStripMenuItem_MouseMove);
                var withEventsField_FieldMacroSaveToolStripMenuItem_Click = new EventHandler(FieldMacroSaveToolStripMenuItem_Click);
                if (_FieldMacroSaveToolStripMenuItem != null)
                {
                    _FieldMacroSaveToolStripMenuItem.MouseMove -= withEventsField_FieldMacroSaveToolStripMenuItem_MouseMove;
                    _FieldMacroSaveToolStripMenuItem.Click -= withEventsField_FieldMacroSaveToolStripMenuItem_Click;
                }

                _FieldMacroSaveToolStripMenuItem = value;
                if (_FieldMacroSaveToolStripMenuItem != null)
                {
                    _FieldMacroSaveToolStripMenuItem.MouseMove += withEventsField_FieldMacroSaveToolStripMenuItem_MouseMove;
                    _FieldMacroSaveToolStripMenuItem.Click += withEventsField_FieldMacroSaveToolStripMenuItem_Click;
                }
            }
        }

        internal virtual ToolStripMenuItem FieldMacroDeleteToolStripMenuItem
        {
            [global::System.Diagnostics.DebuggerNonUserCode()]
            get
            {
                return _FieldMacroDeleteToolStripMenuItem;
            }

            [global::System.Diagnostics.DebuggerNonUserCode()]
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                var withEventsField_FieldMacroDeleteToolStripMenuItem_Click = new EventHandler(FieldMacroDeleteToolStripMenuItem_Click);
                var withEventsField_FieldMacroDeleteToolStripMenuItem_MouseMove = new MouseEventHandler(FieldMacroDeleteToolStripMenuItem_MouseMove);
                if (_FieldMacroDeleteToolStripMenuItem != null)
                {
                    _FieldMacroDeleteToolStripMenuItem.Click -= withEventsField_FieldMacroDeleteToolStripMenuItem_Click;
                    _FieldMacroDeleteToolStripMenuItem.MouseMove -= withEventsField_FieldMacroDeleteToolStripMenuItem_MouseMove;
                }

                _FieldMacroDeleteToolStripMenuItem = value;
                if (_FieldMacroDeleteToolStripMenuItem != null)
                {
                    _FieldMacroDeleteToolStripMenuItem.Click += withEventsField_FieldMacroDeleteToolStripMenuItem_Click;
                    _FieldMacroDeleteToolStripMenuItem.MouseMove += withEventsField_FieldMacroDeleteToolStripMenuItem_MouseMove;
                }
            }
        }

        internal virtual ToolStripMenuItem TextGenerellToolStripMenuItem
        {
            [global::System.Diagnostics.DebuggerNonUserCode()]
            get
            {
                return _TextGenerellToolStripMenuItem;
            }

            [global::System.Diagnostics.DebuggerNonUserCode()]
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                var withEventsField_TextGenerellToolStripMenuItem_MouseMove = new MouseEventHandler(TextGenerellToolStripMenuItem_MouseMove);
                if (_TextGenerellToolStripMenuItem != null)
                {
                    _TextGenerellToolStripMenuItem.MouseMove -= withEventsField_TextGenerellToolStripMenuItem_MouseMove;
                }

                _TextGenerellToolStripMenuItem = value;
                if (_TextGenerellToolStripMenuItem != null)
                {
                    _TextGenerellToolStripMenuItem.MouseMove += withEventsField_TextGenerellToolStripMenuItem_MouseMove;
                }
            }
        }

        internal virtual ToolStripMenuItem TextFieldToolStripMenuItem
        {
            [global::System.Diagnostics.DebuggerNonUserCode()]
            get
            {
                return _TextFieldToolStripMenuItem;
            }

            [global::System.Diagnostics.DebuggerNonUserCode()]
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                var withEventsField_TextFieldToolStripMenuItem_MouseMove = new MouseEventHandler(TextFieldToolStripMenuItem_MouseMove);
                var withEventsField_TextFieldToolStripMenuItem_Click = new EventHandler(TextFieldToolStripMenuItem_Click);
                if (_TextFieldToolStripMenuItem != null)
                {
                    _TextFieldToolStripMenuItem.MouseMove -= withEventsField_TextFieldToolStripMenuItem_MouseMove;
                    _TextFieldToolStripMenuItem.Click -= withEventsField_TextFieldToolStripMenuItem_Click;
                }

                _TextFieldToolStripMenuItem = value;
                if (_TextFieldToolStripMenuItem != null)
                {
                    _TextFieldToolStripMenuItem.MouseMove += withEventsField_TextFieldToolStripMenuItem_MouseMove;
                    _TextFieldToolStripMenuItem.Click += withEventsField_TextFieldToolStripMenuItem_Click;
                }
            }
        }

        internal virtual ToolStripMenuItem TextInfoToolStripMenuItem
        {
            [global::System.Diagnostics.DebuggerNonUserCode()]
            get
            {
                return _TextInfoToolStripMenuItem;
            }

            [global::System.Diagnostics.DebuggerNonUserCode()]
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                var withEventsField_TextInfoToolStripMenuItem_MouseMove = new MouseEventHandler(TextInfoToolStripMenuItem_MouseMove);
                var withEventsField_TextInfoToolStripMenuItem_Click = new EventHandler(TextInfoToolStripMenuItem_Click);
                if (_TextInfoToolStripMenuItem != null)
                {
                    _TextInfoToolStripMenuItem.MouseMove -= withEventsField_TextInfoToolStripMenuItem_MouseMove;
                    _TextInfoToolStripMenuItem.Click -= withEventsField_TextInfoToolStripMenuItem_Click;
                }

                _TextInfoToolStripMenuItem = value;
                if (_TextInfoToolStripMenuItem != null)
                {
                    _TextInfoToolStripMenuItem.MouseMove += withEventsField_TextInfoToolStripMenuItem_MouseMove;
                    _TextInfoToolStripMenuItem.Click += withEventsField_TextInfoToolStripMenuItem_Click;
                }
            }
        }

        internal virtual ToolStripMenuItem TextAlarmToolStripMenuItem
        {
            [global::System.Diagnostics.DebuggerNonUserCode()]
            get
            {
                return _TextAlarmToolStripMenuItem;
            }

            [global::System.Diagnostics.DebuggerNonUserCode()]
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                var withEventsField_TextAlarmToolStripMenuItem_MouseMove = new MouseEventHandler(TextAlarmToolStripMenuItem_MouseMove);
                var withEventsField_TextAlarmToolStripMenuItem_Click = new EventHandler(TextAlarmToolStripMenuItem_Click);
                if (_TextAlarmToolStripMenuItem != null)
                {
                    _TextAlarmToolStripMenuItem.MouseMove -= withEventsField_TextAlarmToolStripMenuItem_MouseMove;
                    _TextAlarmToolStripMenuItem.Click -= withEventsField_TextAlarmToolStripMenuItem_Click;
                }

                _TextAlarmToolStripMenuItem = value;
                if (_TextAlarmToolStripMenuItem != null)
                {
                    _TextAlarmToolStripMenuItem.MouseMove += withEventsField_TextAlarmToolStripMenuItem_MouseMove;
                    _TextAlarmToolStripMenuItem.Click += withEventsField_TextAlarmToolStripMenuItem_Click;
                }
            }
        }

        internal virtual ToolStripMenuItem TextAuthToolStripMenuItem
        {
            [global::System.Diagnostics.DebuggerNonUserCode()]
            get
            {
                return _TextAuthToolStripMenuItem;
            }

            [global::System.Diagnostics.DebuggerNonUserCode()]
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                var withEventsField_TextAuthToolStripMenuItem_MouseMove = new MouseEventHandler(TextAuthToolStripMenuItem_MouseMove);
                var withEventsField_TextAuthToolStripMenuItem_Click = new EventHandler(TextAuthToolStripMenuItem_Click);
                if (_TextAuthToolStripMenuItem != null)
                {
                    _TextAuthToolStripMenuItem.MouseMove -= withEventsField_TextAuthToolStripMenuItem_MouseMove;
                    _TextAuthToolStripMenuItem.Click -= withEventsField_TextAuthToolStripMenuItem_Click;
                }

                _TextAuthToolStripMenuItem = value;
                if (_TextAuthToolStripMenuItem != null)
                {
                    _TextAuthToolStripMenuItem.MouseMove += withEventsField_TextAuthToolStripMenuItem_MouseMove;
                    _TextAuthToolStripMenuItem.Click += withEventsField_TextAuthToolStripMenuItem_Click;
                }
            }
        }

        internal virtual ToolStripMenuItem CommunicationGenerellToolStripMenuItem
        {
            [global::System.Diagnostics.DebuggerNonUserCode()]
            get
            {
                return _CommunicationGenerellToolStripMenuItem;
            }

            [global::System.Diagnostics.DebuggerNonUserCode()]
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                var withEventsField_CommunicationGenerellToolStripMenuItem_MouseMove = new MouseEventHandler(CommunicationGenerellToolStripMenuItem_MouseMove);
                var withEventsField_CommunicationGenerellToolStripMenuItem_DropDownOpening = new EventHandler(CommunicationGenerellToolStripMenuItem_DropDownOpening);
                if (_CommunicationGenerellToolStripMenuItem != null)
                {
                    _CommunicationGenerellToolStripMenuItem.MouseMove -= withEventsField_CommunicationGenerellToolStripMenuItem_MouseMove;
                    _CommunicationGenerellToolStripMenuItem.DropDownOpening -= withEventsField_CommunicationGenerellToolStripMenuItem_DropDownOpening;
                }

                _CommunicationGenerellToolStripMenuItem = value;
                if (_CommunicationGenerellToolStripMenuItem != null)
                {
                    _CommunicationGenerellToolStripMenuItem.MouseMove += withEventsField_CommunicationGenerellToolStripMenuItem_MouseMove;
                    _CommunicationGenerellToolStripMenuItem.DropDownOpening += withEventsField_CommunicationGenerellToolStripMenuItem_DropDownOpening;
                }
            }
        }

        internal virtual ToolStripMenuItem CommunicationChannelToolStripMenuItem
        {
            [global::System.Diagnostics.DebuggerNonUserCode()]
            get
            {
                return _CommunicationChannelToolStripMenuItem;
            }

            [global::System.Diagnostics.DebuggerNonUserCode()]
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                var withEventsField_CommunicationChannelToolStripMenuItem_MouseMove = new MouseEventHandler(CommunicationChannelToolStripMenuItem_MouseMove);
                var withEventsField_CommunicationChannelToolStripMenuItem_Click = new EventHandler(CommunicationChannelToolStripMenuItem_Click);
                if (_CommunicationChannelToolStripMenuItem != null)
                {
                    _CommunicationChannelToolStripMenuItem.MouseMove -= withEventsField_CommunicationChannelToolStripMenuItem_MouseMove;
                    _CommunicationChannelToolStripMenuItem.Click -= withEventsField_CommunicationChannelToolStripMenuItem_Click;
                }

                _CommunicationChannelToolStripMenuItem = value;
                if (_CommunicationChannelToolStripMenuItem != null)
                {
                    _CommunicationChannelToolStripMenuItem.MouseMove += withEventsField_CommunicationChannelToolStripMenuItem_MouseMove;
                    _CommunicationChannelToolStripMenuItem.Click += withEventsField_CommunicationChannelToolStripMenuItem_Click;
                }
            }
        }

        internal virtual ToolStripMenuItem CommunicationVDFToolStripMenuItem
        {
            [global::System.Diagnostics.DebuggerNonUserCode()]
            get
            {
                return _CommunicationVDFToolStripMenuItem;
            }

            [global::System.Diagnostics.DebuggerNonUserCode()]
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                var withEventsField_CommunicationVDFToolStripMenuItem_MouseMove = new MouseEventHandler(CommunicationVDFToolStripMenuItem_MouseMove);
                var withEventsField_CommunicationVDFToolStripMenuItem_Click = new EventHandler(CommunicationVDFToolStripMenuItem_Click);
                if (_CommunicationVDFToolStripMenuItem != null)
                {
                    _CommunicationVDFToolStripMenuItem.MouseMove -= withEventsField_CommunicationVDFToolStripMenuItem_MouseMove;
                    _CommunicationVDFToolStripMenuItem.Click -= withEventsField_CommunicationVDFToolStripMenuItem_Click;
                }

                _CommunicationVDFToolStripMenuItem = value;
                if (_CommunicationVDFToolStripMenuItem != null)
                {
                    _CommunicationVDFToolStripMenuItem.MouseMove += withEventsField_CommunicationVDFToolStripMenuItem_MouseMove;
                    _CommunicationVDFToolStripMenuItem.Click += withEventsField_CommunicationVDFToolStripMenuItem_Click;
                }
            }
        }

        internal virtual ToolStripMenuItem CommunicationPVQueryToolStripMenuItem
        {
            [global::System.Diagnostics.DebuggerNonUserCode()]
            get
            {
                return _CommunicationPVQueryToolStripMenuItem;
            }

            [global::System.Diagnostics.DebuggerNonUserCode()]
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                var withEventsField_CommunicationPVQueryToolStripMenuItem_MouseMove = new MouseEventHandler(CommunicationPVQueryToolStripMenuItem_MouseMove);
                var withEventsField_CommunicationPVQueryToolStripMenuItem_Click = new EventHandler(CommunicationPVQueryToolStripMenuItem_Click);
                if (_CommunicationPVQueryToolStripMenuItem != null)
                {
                    _CommunicationPVQueryToolStripMenuItem.MouseMove -= withEventsField_CommunicationPVQueryToolStripMenuItem_MouseMove;
                    _CommunicationPVQueryToolStripMenuItem.Click -= withEventsField_CommunicationPVQueryToolStripMenuItem_Click;
                }

                _CommunicationPVQueryToolStripMenuItem = value;
                if (_CommunicationPVQueryToolStripMenuItem != null)
                {
                    _CommunicationPVQueryToolStripMenuItem.MouseMove += withEventsField_CommunicationPVQueryToolStripMenuItem_MouseMove;
                    _CommunicationPVQueryToolStripMenuItem.Click += withEventsField_CommunicationPVQueryToolStripMenuItem_Click;
                }
            }
        }

        internal virtual ToolStripMenuItem CommunicationPVMoveToolStripMenuItem
        {
            [global::System.Diagnostics.DebuggerNonUserCode()]
            get
            {
                return _CommunicationPVMoveToolStripMenuItem;
            }

            [global::System.Diagnostics.DebuggerNonUserCode()]
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                var withEventsField_CommunicationPVMoveToolStripMenuItem_MouseMove = new MouseEventHandler(CommunicationPVMoveToolStripMenuItem_MouseMove);
                var withEventsField_CommunicationPVMoveToolStripMenuItem_Click = new EventHandler(CommunicationPVMoveToolStripMenuItem_Click);
                if (_CommunicationPVMoveToolStripMenuItem != null)
                {
                    _CommunicationPVMoveToolStripMenuItem.MouseMove -= withEventsField_CommunicationPVMoveToolStripMenuItem_MouseMove;
                    _CommunicationPVMoveToolStripMenuItem.Click -= withEventsField_CommunicationPVMoveToolStripMenuItem_Click;
                }

                _CommunicationPVMoveToolStripMenuItem = value;
                if (_CommunicationPVMoveToolStripMenuItem != null)
                {
                    _CommunicationPVMoveToolStripMenuItem.MouseMove += withEventsField_CommunicationPVMoveToolStripMenuItem_MouseMove;
                    _CommunicationPVMoveToolStripMenuItem.Click += withEventsField_CommunicationPVMoveToolStripMenuItem_Click;
                }
            }
        }

        internal virtual ToolStripMenuItem OptionGenerellToolStripMenuItem
        {
            [global::System.Diagnostics.DebuggerNonUserCode()]
            get
            {
                return _OptionGenerellToolStripMenuItem;
            }

            [global::System.Diagnostics.DebuggerNonUserCode()]
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                var withEventsField_OptionGenerellToolStripMenuItem_MouseMove = new MouseEventHandler(OptionGenerellToolStripMenuItem_MouseMove);
                if (_OptionGenerellToolStripMenuItem != null)
                {
                    _OptionGenerellToolStripMenuItem.MouseMove -= withEventsField_OptionGenerellToolStripMenuItem_MouseMove;
                }

                _OptionGenerellToolStripMenuItem = value;
                if (_OptionGenerellToolStripMenuItem != null)
                {
                    _OptionGenerellToolStripMenuItem.MouseMove += withEventsField_OptionGenerellToolStripMenuItem_MouseMove;
                }
            }
        }

        internal virtual ToolStripMenuItem OptionReceptToolStripMenuItem
        {
            [global::System.Diagnostics.DebuggerNonUserCode()]
            get
            {
                return _OptionReceptToolStripMenuItem;
            }

            [global::System.Diagnostics.DebuggerNonUserCode()]
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                var withEventsField_OptionReceptToolStripMenuItem_MouseMove = new MouseEventHandler(OptionReceptToolStripMenuItem_MouseMove);
                var withEventsField_OptionReceptToolStripMenuItem_Click = new EventHandler(OptionReceptToolStripMenuItem_Click);
                if (_OptionReceptToolStripMenuItem != null)
                {
                    _OptionReceptToolStripMenuItem.MouseMove -= withEventsField_OptionReceptToolStripMenuItem_MouseMove;
                    _OptionReceptToolStripMenuItem.Click -= withEventsField_OptionReceptToolStripMenuItem_Click;
                }

                _OptionReceptToolStripMenuItem = value;
                if (_OptionReceptToolStripMenuItem != null)
                {
                    _OptionReceptToolStripMenuItem.MouseMove += withEventsField_OptionReceptToolStripMenuItem_MouseMove;
                    _OptionReceptToolStripMenuItem.Click += withEventsField_OptionReceptToolStripMenuItem_Click;
                }
            }
        }
    }
}
